Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's user settings: the list of recently opened section files.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()>
        Public Property RecentFiles() As Global.System.Collections.Generic.List(Of Global.Section.projectStruct)
            Get
                Return CType(Me("RecentFiles"), Global.System.Collections.Generic.List(Of Global.Section.projectStruct))
            End Get
            Set(value As Global.System.Collections.Generic.List(Of Global.Section.projectStruct))
                Me("RecentFiles") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.MainProgram.My.MySettings
            Get
                Return Global.MainProgram.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
