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
        ''' <summary>
        ''' The picture kept under Name (its PNG bytes in the resources), as a new Bitmap on each call.
        ''' The pictures that the first commit lacks are all one blank 32x32 placeholder (Resources\Blank.png).
        ''' </summary>
        Private Function Image_Of(ByVal Name As String) As Global.System.Drawing.Bitmap
            Dim b() As Byte = CType(ResourceManager.GetObject(Name, resourceCulture), Byte())
            Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(b))
        End Function

        Friend ReadOnly Property icClosed_Folder() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icClosed_Folder")
            End Get
        End Property

        Friend ReadOnly Property icOpen_Folder() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icOpen_Folder")
            End Get
        End Property

        Friend ReadOnly Property icOpenFolder() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icOpenFolder")
            End Get
        End Property

        Friend ReadOnly Property icCloseFolder() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icCloseFolder")
            End Get
        End Property

        Friend ReadOnly Property icRALDATECFolder() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icRALDATECFolder")
            End Get
        End Property

        Friend ReadOnly Property icMyDoc() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyDoc")
            End Get
        End Property

        Friend ReadOnly Property icMyDep() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyDep")
            End Get
        End Property

        Friend ReadOnly Property icMyPro() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyPro")
            End Get
        End Property

        Friend ReadOnly Property icMySend() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMySend")
            End Get
        End Property

        Friend ReadOnly Property icMyRec() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyRec")
            End Get
        End Property

        Friend ReadOnly Property icDeps() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icDeps")
            End Get
        End Property

        Friend ReadOnly Property icDep() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icDep")
            End Get
        End Property

        Friend ReadOnly Property icPros() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icPros")
            End Get
        End Property

        Friend ReadOnly Property icPro() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icPro")
            End Get
        End Property

        Friend ReadOnly Property icMyCare() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyCare")
            End Get
        End Property

        Friend ReadOnly Property icMyExpect() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyExpect")
            End Get
        End Property

        Friend ReadOnly Property icTodayDoc() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icTodayDoc")
            End Get
        End Property

        Friend ReadOnly Property icWeekDoc() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icWeekDoc")
            End Get
        End Property

        Friend ReadOnly Property icTodayAccessDoc() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icTodayAccessDoc")
            End Get
        End Property

        Friend ReadOnly Property icWeekAccessDoc() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icWeekAccessDoc")
            End Get
        End Property

        Friend ReadOnly Property icRecycle() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icRecycle")
            End Get
        End Property

        Friend ReadOnly Property icFind() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icFind")
            End Get
        End Property

        Friend ReadOnly Property icCustomer() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icCustomer")
            End Get
        End Property

        Friend ReadOnly Property icConceptPhrase() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icConceptPhrase")
            End Get
        End Property

        Friend ReadOnly Property icDVPhrase() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icDVPhrase")
            End Get
        End Property

        Friend ReadOnly Property icPVPhrase() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icPVPhrase")
            End Get
        End Property

        Friend ReadOnly Property icPilotRun() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icPilotRun")
            End Get
        End Property

        Friend ReadOnly Property icMassProduction() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMassProduction")
            End Get
        End Property

        Friend ReadOnly Property icCompany() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icCompany")
            End Get
        End Property

        Friend ReadOnly Property icAuditRec() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditRec")
            End Get
        End Property

        Friend ReadOnly Property icAuditRecAccept() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditRecAccept")
            End Get
        End Property

        Friend ReadOnly Property icAuditRecDeny() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditRecDeny")
            End Get
        End Property

        Friend ReadOnly Property icAuditRecWait() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditRecWait")
            End Get
        End Property

        Friend ReadOnly Property icAuditSend() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditSend")
            End Get
        End Property

        Friend ReadOnly Property icAuditSendAccept() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditSendAccept")
            End Get
        End Property

        Friend ReadOnly Property icAuditSendDeny() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditSendDeny")
            End Get
        End Property

        Friend ReadOnly Property icAuditSendWait() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAuditSendWait")
            End Get
        End Property

        Friend ReadOnly Property icMySendRec() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMySendRec")
            End Get
        End Property

        Friend ReadOnly Property icAudit() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icAudit")
            End Get
        End Property

        Friend ReadOnly Property icPublicLibs() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icPublicLibs")
            End Get
        End Property

        Friend ReadOnly Property icShareLibs() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icShareLibs")
            End Get
        End Property

        Friend ReadOnly Property icMyShare() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyShare")
            End Get
        End Property

        Friend ReadOnly Property icMyShareFolder() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icMyShareFolder")
            End Get
        End Property

        Friend ReadOnly Property icLimit() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icLimit")
            End Get
        End Property

        Friend ReadOnly Property icShortcut() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("icShortcut")
            End Get
        End Property

        Friend ReadOnly Property 金迦勒身份证_背面() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("金迦勒身份证_背面")
            End Get
        End Property

        Friend ReadOnly Property 金迦勒身份证_背面_1() As Global.System.Drawing.Bitmap
            Get
                Return Image_Of("金迦勒身份证_背面_1")
            End Get
        End Property
    End Module
End Namespace
