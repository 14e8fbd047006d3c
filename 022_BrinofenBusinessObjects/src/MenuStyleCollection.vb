' Keyed collection of MenuStyle indexed by PropertyName, optionally filled from every remaining
' IDataReader row and then closed; adding a second item with an existing PropertyName throws
' ArgumentException.
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization


<Serializable> _
Public Class MenuStyleCollection
    Inherits KeyedCollection(Of String, MenuStyle)


#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As MenuStyle) As String
        Return item.PropertyName
    End Function

    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read()
            MyBase.Add(New MenuStyle(reader, False))
        End While

        If Not reader.IsClosed Then reader.Close()

    End Sub
#End Region


End Class
