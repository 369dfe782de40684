Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Typed access to the entries of My Project\Resources.resx, embedded as ERP.Resources.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ERP.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        ''' Drops the change triggers of the parts-list table #TableName where they exist.
        ''' </summary>
        Friend ReadOnly Property TR_PS_Drop() As String
            Get
                Return ResourceManager.GetString("TR_PS_Drop", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' After rows are added to parts-list table #TableName, marks its structure version #PS_ID as needing a BOM update (PS_Version.Dirty).
        ''' </summary>
        Friend ReadOnly Property TR_PS_Insert() As String
            Get
                Return ResourceManager.GetString("TR_PS_Insert", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' After rows of parts-list table #TableName change, marks its structure version #PS_ID as needing a BOM update (PS_Version.Dirty).
        ''' </summary>
        Friend ReadOnly Property TR_PS_Update() As String
            Get
                Return ResourceManager.GetString("TR_PS_Update", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' After rows are removed from parts-list table #TableName, marks its structure version #PS_ID as needing a BOM update (PS_Version.Dirty).
        ''' </summary>
        Friend ReadOnly Property TR_PS_Delete() As String
            Get
                Return ResourceManager.GetString("TR_PS_Delete", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
