Imports Brinofen.LiveLink.Interface


''' <summary>
''' Interface used to implement a parser for intelligent device data packets.
''' </summary>
Public Interface IPar


   ''' <summary>
   ''' "Connects" to the database and prepares the parser for imports
   ''' </summary>
   Sub ImportStart(Optional ByVal PersistantConnection As Boolean = Nothing, Optional ByVal useCache As Boolean = Nothing, Optional ByVal daysToCache As Integer = 5)

   ''' <summary>
   ''' Breaks the connection to the database
   ''' </summary>
   Sub ImportEnd(Optional ByVal PersistantConnection As Boolean = Nothing)

   ''' <summary>
   ''' Clears the cache, if any
   ''' </summary>
   Sub ClearCache()
   ''' <summary>
   ''' This is used to write data packets to the database. The parser will break the string it's self apart, based on the device and record types
   ''' </summary>
   ''' <param name="data">String representation of the data packet to be processed.</param>
   ''' <remarks>Return True or False depending on whether the data is successfully written to the database or not</remarks>
   Function ProcessDataPacket(ByVal data As String, Optional ByVal busDay As String = "", Optional ByVal useCache As Boolean = Nothing) As Boolean

   ''' <summary>
   ''' This event is fired when a record is successfully imported/processed.
   ''' </summary>
   Event RecordImported()

   ''' <summary>
   ''' This event is fired when a record is skipped (usually due to sub level records)
   ''' </summary>
   Event RecordSkipped()

End Interface
