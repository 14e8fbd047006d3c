''' <summary>
''' Abstract base holding the DMPC XML data, which is fixed at construction, and a current day that
''' subclasses query against and callers may change.
''' </summary>
Public MustInherit Class XmlDataBase
    Private _data As DmpcXmlData
    Private _day As DateTime

    Public Sub New(ByVal data As DmpcXmlData, ByVal currentDay As DateTime)
        _data = data
        _day = currentDay
    End Sub

    Public ReadOnly Property Data() As DmpcXmlData
        Get
            Return _data
        End Get
    End Property

    Public Property CurrentDay() As DateTime
        Get
            Return _day
        End Get
        Set(ByVal value As DateTime)
            _day = value
        End Set
    End Property
End Class
