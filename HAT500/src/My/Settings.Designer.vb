Option Strict On
Option Explicit On

Imports System.Configuration

Namespace My

    ''' <summary>
    ''' The user settings of Settings.settings: model, language, port, the three passwords and the
    ''' stop bits. They are saved on exit (SaveMySettingsOnExit) and by Common.SaveConfig.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Object, ByVal e As EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
                Return defaultInstance
            End Get
        End Property

        <UserScopedSetting(), DefaultSettingValue("HAT520N")> _
        Public Property ModName() As String
            Get
                Return CType(Me("ModName"), String)
            End Get
            Set(ByVal value As String)
                Me("ModName") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")> _
        Public Property Languange() As String
            Get
                Return CType(Me("Languange"), String)
            End Get
            Set(ByVal value As String)
                Me("Languange") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("COM1")> _
        Public Property COM() As String
            Get
                Return CType(Me("COM"), String)
            End Get
            Set(ByVal value As String)
                Me("COM") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("1111")> _
        Public Property Technician1() As String
            Get
                Return CType(Me("Technician1"), String)
            End Get
            Set(ByVal value As String)
                Me("Technician1") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("2222")> _
        Public Property Technician2() As String
            Get
                Return CType(Me("Technician2"), String)
            End Get
            Set(ByVal value As String)
                Me("Technician2") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("8888")> _
        Public Property Engineer() As String
            Get
                Return CType(Me("Engineer"), String)
            End Get
            Set(ByVal value As String)
                Me("Engineer") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("1")> _
        Public Property StopBits() As Integer
            Get
                Return CType(Me("StopBits"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StopBits") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.HAT500.My.MySettings
            Get
                Return Global.HAT500.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
