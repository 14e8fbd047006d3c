''' <summary>
''' Exposes a resource type, key and original text so a translated value can be stored.
''' </summary>
Public Interface ITranslatable

#Region "Properties"

    ReadOnly Property ResourceType() As String
    ReadOnly Property ResourceKey() As String
    ReadOnly Property OriginalValue() As String
    Property TranslatedValue() As String

#End Region

End Interface
