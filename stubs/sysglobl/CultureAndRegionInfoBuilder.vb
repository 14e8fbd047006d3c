' Stand-in for sysglobl.dll (System.Globalization.CultureAndRegionInfoBuilder), which Mono does not
' have: custom cultures cannot be registered on this machine, so creating a builder or unregistering
' a culture throws PlatformNotSupportedException, as a failed registration does on Windows. Only the
' members the project calls.
Namespace System.Globalization

    Public Enum CultureAndRegionModifiers
        None = 0
    End Enum

    Public NotInheritable Class CultureAndRegionInfoBuilder

        Public Sub New(ByVal cultureName As String, ByVal flags As CultureAndRegionModifiers)
            Throw New PlatformNotSupportedException("Custom cultures cannot be registered on this platform.")
        End Sub

        Public Property Parent As CultureInfo
        Public Property CultureEnglishName As String
        Public Property CultureNativeName As String
        Public Property RegionEnglishName As String
        Public Property RegionNativeName As String

        Public Sub LoadDataFromCultureInfo(ByVal culture As CultureInfo)
        End Sub

        Public Sub LoadDataFromRegionInfo(ByVal region As RegionInfo)
        End Sub

        Public Sub Register()
            Throw New PlatformNotSupportedException("Custom cultures cannot be registered on this platform.")
        End Sub

        Public Shared Sub Unregister(ByVal cultureName As String)
            Throw New PlatformNotSupportedException("Custom cultures cannot be registered on this platform.")
        End Sub

    End Class

End Namespace
