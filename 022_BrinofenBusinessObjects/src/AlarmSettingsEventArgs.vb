''' <summary>
''' Event arguments carrying an AlarmActionSettingCollection in Settings; no constructor sets it, so
''' it is Nothing until assigned.
''' </summary>
Public Class AlarmSettingsEventArgs
    Inherits EventArgs

    Private _settings As AlarmActionSettingCollection

    Public Property Settings() As AlarmActionSettingCollection
        Get
            Return Me._settings
        End Get
        Set(ByVal value As AlarmActionSettingCollection)
            _settings = value
        End Set
    End Property

End Class
