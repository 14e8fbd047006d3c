''' <summary>
''' Event data carrying a DmpcItem and a quantity; with only the default constructor, both are set
''' through the properties.
''' </summary>
Public Class WasteEventArgs
    Inherits System.EventArgs

    Private _quantity As Integer
    Public Property Quantity() As Integer
        Get
            Return _quantity
        End Get
        Set(ByVal value As Integer)
            _quantity = value
        End Set
    End Property

    Private _item As DmpcItem
    Public Property Item() As DmpcItem
        Get
            Return _item
        End Get
        Set(ByVal value As DmpcItem)
            _item = value
        End Set
    End Property
End Class
