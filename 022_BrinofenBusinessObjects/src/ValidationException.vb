Imports System.Text
Imports RENVATEC.Utilities

Public Class ValidationException
    Inherits MxException

    ''' <summary>
    ''' The validatable object raising the exception (optionally). 
    ''' </summary>
    Private _validationObject As IValidatable

#Region " Constructor "

    ''' <summary>
    ''' Exception default constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Exception constructor with specified error message.
    ''' </summary>
    ''' <param name="message">A string that describes the error.</param>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    ''' <summary>
    ''' Exception constructor with no message and specified validatable object
    ''' </summary>
    ''' <param name="validationObject">Object that has thrown the exception.</param>
    Public Sub New(ByVal validationObject As IValidatable)
        ' Chaining to the parameterless constructor leaves the message at the base exception's
        ' default.
        Me.New()
        Me._validationObject = validationObject
    End Sub

    ''' <summary>
    ''' Exception constructor with message and specified validatable object
    ''' </summary>
    ''' <param name="message">A string that describes the error.</param>
    ''' <param name="validationObject">Object that has thrown the exception.</param>
    Public Sub New(ByVal message As String, ByVal validationObject As IValidatable)
        Me.New(message)
        Me._validationObject = validationObject
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Get the validation object raising the exception.
    ''' </summary>
    Public ReadOnly Property ValidationObject() As IValidatable
        Get
            Return Me._validationObject
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Messages are joined with each one followed by "&lt;BR&gt;", so errors "A" and "B" give
    ''' "A&lt;BR&gt;B&lt;BR&gt;", and an empty error list gives an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim result = New StringBuilder()


        If Me._validationObject Is Nothing Then
            Return MyBase.ToString()
        End If

        For Each evt As MxEvent In Me._validationObject.ValidationErrors.ToArray
            result.Append(evt.Text + "<BR>")

        Next


        Return result.ToString


    End Function

#End Region


End Class
