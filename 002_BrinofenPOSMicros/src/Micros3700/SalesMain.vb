' Immutable holder pairing a sales-main record ID with its parent item's PLU code ID and code; the
' read-only properties are set only in the constructor.
Namespace Micros3700
   Public Class SalesMain

#Region " Properties "
      Public ReadOnly Property SalesMainID As Long

      Public ReadOnly Property PluCodeIdOfParent As Integer

      Public ReadOnly Property PluCodeOfParent As String

#End Region

#Region " Construction "

      Public Sub New(salesMainId As Long, pluCodeIdOfParent As Integer, pluCodeOfParent As String)
         Me.SalesMainID = salesMainId
         Me.PluCodeIdOfParent = pluCodeIdOfParent
         Me.PluCodeOfParent = pluCodeOfParent
      End Sub
#End Region

   End Class
End Namespace
