Imports System.Xml.Serialization
''' <summary>
''' Describes one searchable field: its name, a title string, and the Type of its values.
''' </summary>
<Serializable()> _
Public Class FieldInformation

#Region "Declaration"

	Private _name As String
	Private _dataType As Type
	'This was a use control, but the hive minds want something different for the search control.
	Private _title As String

#End Region

#Region "Properties"
	''' <summary>
	''' Gets/sets the column/table name to be searched and matched on.
	''' </summary>
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(ByVal Value As String)
			_name = Value
		End Set
	End Property
	Public Property DataType() As Type
		Get
			Return _dataType
		End Get
		Set(ByVal Value As Type)
			_dataType = Value
		End Set
	End Property

	Public Property Title() As String
		Get
			Return _title
		End Get
		Set(ByVal Value As String)
			_title = Value
		End Set
	End Property

#End Region

	Public Sub New()

	End Sub

	''' <summary>
	''' The argument order is name, title, dataType, which differs from the property order. Name and
	''' title are both strings, so swapping them still compiles.
	''' </summary>
	Public Sub New(ByVal name As String, ByVal title As String, ByVal dataType As Type)
		_name = name
		_title = title
		_dataType = dataType
	End Sub

End Class
