' The program's user settings (Settings.settings), saved per user: My.Settings.
Namespace My
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>The folder that holds the game's folder, ending in "\".</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property hlpath() As String
            Get
                Return CType(Me("hlpath"), String)
            End Get
            Set(ByVal value As String)
                Me("hlpath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property FirstRun() As Boolean
            Get
                Return CType(Me("FirstRun"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("FirstRun") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property RadioButtonChecked() As Integer
            Get
                Return CType(Me("RadioButtonChecked"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("RadioButtonChecked") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ComboSelectedIndex() As Integer
            Get
                Return CType(Me("ComboSelectedIndex"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ComboSelectedIndex") = value
            End Set
        End Property

        ''' <summary>Custom sizes; item 0 is the entry that opens the add dialog.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>" & vbCrLf & "<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & vbCrLf & "  <string>Add a size...</string>" & vbCrLf & "</ArrayOfString>")>
        Public Property MyCustom() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("MyCustom"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("MyCustom") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Image_Open_Resize.My.MySettings
            Get
                Return Global.Image_Open_Resize.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
