''' <summary>
''' The polled data translations sent down with the offline settings.
''' </summary>
<Serializable()> _
Public Class PolledDataTranslationList
    Inherits List(Of PolledDataTranslation)
End Class
