' Holds a float amount identified by a string float number, marked as a starting or closing float
' and stamped with a time. It can be built from arguments, from the current row of an IDataReader,
' from an IDictionary, or by copying another instance. Items exposes the four fields as a cached
' dictionary that every setter discards, and Empty gives one shared instance filled with sentinel
' values.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data

<Serializable()> Public Class OfflineFloatValue
   Inherits MxBusinessObject
   #Region " Declarations "

   Dim _floatNumber As String
   Dim _floatValue As Decimal
   Dim _type As FloatType
   Dim _timeStamp As DateTime

   #End Region

   #Region " Accessors "

   Public Enum FloatType As Integer
      StartingFloat = 0
      ClosingFloat = 1
   End Enum

   Public Property FloatNumber() As String
         Get
            Return _floatNumber
         End Get
         Set(ByVal Value As String)
            _floatNumber = Value
            _items = Nothing
         End Set
   End Property

  
   Public Property FloatValue() As Decimal
         Get
            Return _floatValue
         End Get
         Set(ByVal Value As Decimal)
            _floatValue = Value
            _items = Nothing
         End Set
   End Property

  
   ''' <summary>
   ''' Brackets let the reserved word Type serve as a property name.
   ''' </summary>
   Public Property [Type]() As FloatType
         Get
            Return _type
         End Get
         Set(ByVal Value As FloatType)
            _type = Value
            _items = Nothing
         End Set
   End Property

  
   Public Property TimeStamp() As DateTime
         Get
            Return _timeStamp
         End Get
         Set(ByVal Value As DateTime)
            _timeStamp = Value
            _items = Nothing
         End Set
   End Property


   #End Region

   #Region " Constructors "

   Public Sub New()
      
   End Sub

   Public Sub New( _
                  ByVal floatNumber As String, _
                  ByVal floatValue As Decimal, _
                  ByVal type As FloatType, _
                  ByVal timeStamp As DateTime _
                  )

      _floatNumber = floatNumber
      _floatValue = floatValue
      _type = type
      _timeStamp = timeStamp

   End Sub

   Public Sub New( _
          ByVal reader As IDataReader, _
          Optional ByVal closeAfterRead as Boolean = true _
          )

      _floatNumber = MxDataUtility.TryGetValueFromReader(Of String)( reader, "FloatNumber", nothing)
      ' Decimal.MinValue is the fallback here and in Empty, so an absent amount is told apart by
      ' that value, not by zero.
      _floatValue = MxDataUtility.TryGetValueFromReader( reader, "FloatValue", Decimal.MinValue)
      ' A missing Type reads as StartingFloat (0), the same as a genuine starting float.
      _type = MxDataUtility.TryGetValueFromReader( reader, "Type", FloatType.StartingFloat)
      _timeStamp = MxDataUtility.TryGetValueFromReader( reader, "TimeStamp", MxConstants.DATETIME_NULL)

      ' With the default True the reader is closed after one row; pass False to keep reading
      ' further rows.
      If closeAfterRead then
         reader.Close
      End If

   End Sub

   Public Sub New( _
           ByVal dictionary As IDictionary _
           )

      ' Missing FloatNumber gives String.Empty here but Nothing from the reader constructor.
      _floatNumber = MxDataUtility.TryGetValueFromDictionary( dictionary, "FloatNumber", String.Empty)
      _floatValue = MxDataUtility.TryGetValueFromDictionary( dictionary, "FloatValue", Decimal.MinValue)
      _type = MxDataUtility.TryGetValueFromDictionary( dictionary, "Type", FloatType.StartingFloat)
      _timeStamp = MxDataUtility.TryGetValueFromDictionary( dictionary, "TimeStamp", MxConstants.DATETIME_NULL)

   End Sub

   ''' <summary>
   ''' Copies through the setters; Type needs Me. because the bare keyword cannot be assigned.
   ''' Decimal and DateTime are value types and String is immutable, so the copy shares no
   ''' changeable state with source. A Nothing source fails on the first read.
   ''' </summary>
   Public Sub New(source as OfflineFloatValue)
      FloatNumber = source.FloatNumber
      FloatValue = source.FloatValue
      Me.Type = source.Type
      TimeStamp             = source.TimeStamp
   End Sub

   #End Region
   #Region " Items "

   Private _items As Dictionary(Of String, Object)

   <XmlIgnore()>
   Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
      Get
         ' Built on first read from the current fields; any setter resets it to Nothing so the
         ' next read rebuilds it.
         If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)
            _items.Add( "FloatNumber", _floatNumber )
            _items.Add( "FloatValue", _floatValue )
            _items.Add( "Type", _type )
            _items.Add( "TimeStamp", _timeStamp )
         End If
         Return _items
      End Get
   End Property
   #End Region

   #Region " Shared "

   Private shared _empty As OfflineFloatValue

   Public shared ReadOnly Property Empty() As OfflineFloatValue
      Get
         ' Created once and shared, so changes made through its setters are seen by every caller.
         If _empty Is Nothing then
            _empty = New OfflineFloatValue
            With _empty
               .FloatNumber = String.Empty
               .FloatValue = Decimal.MinValue
               .Type = FloatType.StartingFloat
               .TimeStamp = MxConstants.DATETIME_NULL
            End With
         End If
         Return _empty
      End Get
   End Property

   #End Region

End Class
