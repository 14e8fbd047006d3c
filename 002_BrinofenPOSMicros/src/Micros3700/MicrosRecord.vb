' Mutable holder tying a DataRow to its IDs, sequence number and combined-item flag.
Namespace Micros3700
   Public Class MicrosRecord
      Public UniqueId As Integer
      Public ParentUniqueId As Integer?
      Public SequenceNum As Integer
      Public IsCombinedItem As Boolean
      Public MicrosRow As DataRow
   End Class
End Namespace
