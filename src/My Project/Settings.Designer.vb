Namespace My

    ' The user's settings that InitializeComponent binds; saved on exit (SaveMySettingsOnExit).
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                ' Mono writes a setting that still holds its default as an empty value; set again,
                ' the default itself is written.
                For Each value As Global.System.Configuration.SettingsPropertyValue In defaultInstance.PropertyValues
                    If value.UsingDefaultValue Then value.PropertyValue = value.PropertyValue
                Next
                defaultInstance.Save()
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

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property agentcharctor() As String
            Get
                Return CType(Me("agentcharctor"), String)
            End Get
            Set(ByVal value As String)
                Me("agentcharctor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CheckTime0() As Boolean
            Get
                Return CType(Me("CheckTime0"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CheckTime0") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CheckTime1() As Boolean
            Get
                Return CType(Me("CheckTime1"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CheckTime1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CheckTime2() As Boolean
            Get
                Return CType(Me("CheckTime2"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CheckTime2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CheckTime3() As Boolean
            Get
                Return CType(Me("CheckTime3"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CheckTime3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("3")> _
        Public Property Notice_Numbrer() As String
            Get
                Return CType(Me("Notice_Numbrer"), String)
            End Get
            Set(ByVal value As String)
                Me("Notice_Numbrer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("ControlText")> _
        Public Property agentlabelforcolor() As Global.System.Drawing.Color
            Get
                Return CType(Me("agentlabelforcolor"), Global.System.Drawing.Color)
            End Get
            Set(ByVal value As Global.System.Drawing.Color)
                Me("agentlabelforcolor") = value
            End Set
        End Property

        ' The calendar sites' address prefixes (SetEconomicInd, SetEconomicInd2), read from the .exe's config.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.rakuten-sec.co.jp/web/market/ginfo_calendar/keizai_calendar_all_")> _
        Public ReadOnly Property EconomicIndURI() As String
            Get
                Return CType(Me("EconomicIndURI"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.klug-data.jp/nomurajoy/")> _
        Public ReadOnly Property EconomicInd2URI() As String
            Get
                Return CType(Me("EconomicInd2URI"), String)
            End Get
        End Property

    End Class

End Namespace
