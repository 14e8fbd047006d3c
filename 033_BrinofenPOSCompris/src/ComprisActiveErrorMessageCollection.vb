Imports System.ComponentModel

''' <summary>
''' Typed wrappers over ArrayList. Shadows only hides the base members when called through this
''' type; through an ArrayList reference any object can be added, and Item then throws
''' InvalidCastException.
''' </summary>
<Serializable> _
<EditorBrowsable(EditorBrowsableState.Advanced)> _
Public Class ComprisActiveErrorMessageCollection
	Inherits ArrayList

	''' <summary>
	''' Summary of ComprisActiveErrorMessageCollection.Add
	''' </summary>
	''' <remarks></remarks>	
	Public Shadows Function Add(ByVal obj As ComprisActiveErrorMessage) As ComprisActiveErrorMessage
		MyBase.Add(obj)
		Return obj
	End Function

	''' <summary>
	''' Summary of ComprisActiveErrorMessageCollection.Add
	''' </summary>
	''' <remarks></remarks>	
	Public Shadows Function Add() As ComprisActiveErrorMessage
		' Appends a new empty message and returns it for the caller to fill.
		Return Add(New ComprisActiveErrorMessage())
	End Function

	''' <summary>
	''' Summary of ComprisActiveErrorMessageCollection.Insert
	''' </summary>
	''' <remarks></remarks>
	Public Shadows Sub Insert(ByVal index As Integer, ByVal obj As ComprisActiveErrorMessage)
		MyBase.Insert(index, obj)
	End Sub

	''' <summary>
	''' Summary of ComprisActiveErrorMessageCollection.Remove
	''' </summary>
	''' <remarks></remarks>	
	Public Shadows Sub Remove(ByVal obj As ComprisActiveErrorMessage)
		MyBase.Remove(obj)
	End Sub

	''' <summary>
	''' Summary of ComprisActiveErrorMessageCollection.Item
	''' </summary>
	''' <remarks></remarks>
	Default Public Shadows Property Item(ByVal index As Integer) As ComprisActiveErrorMessage
		Get
			Return CType(MyBase.Item(index), ComprisActiveErrorMessage)
		End Get
		Set(ByVal Value As ComprisActiveErrorMessage)
			MyBase.Item(index) = Value
		End Set
	End Property

	''' <summary>
	''' ObleTia.POS.Compris.ComprisActiveErrorMessageCollection.New
	''' </summary>
	''' <remarks></remarks>	
	Public Sub New()
		MyBase.New()
	End Sub

End Class
