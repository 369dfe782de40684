Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings (My Project\Settings.settings), read from the program's .config file:
    ''' Start_PC_IP in applicationSettings, Label_Printer in userSettings.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The address of the machine on which Module1.Main opens its window (compared with Op.MyIP).
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>
        Public ReadOnly Property Start_PC_IP() As String
            Get
                Return CType(Me("Start_PC_IP"), String)
            End Get
        End Property

        ''' <summary>
        ''' The label printer last chosen in ucPrintSmliLabel ("" until one is chosen).
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Label_Printer() As String
            Get
                Return CType(Me("Label_Printer"), String)
            End Get
            Set(ByVal value As String)
                Me("Label_Printer") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Logistics.My.MySettings
            Get
                Return Global.Logistics.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
