''' <summary>
''' Exception that carries an ErrorType code as well as a message and an inner exception. Every
''' shorter constructor delegates to the three-argument one, so an omitted code becomes Unknown (0)
''' and an omitted inner becomes Nothing. ErrorType values count up from 50001, so
''' CannotDeleteCharacteristic is 50010.
''' </summary>
Public Class MxDataException
    Inherits MxException

    Public Enum ErrorType
        Unknown = 0
        AddStoreAlreadyInExclusiveZone = 50001
        ModifyZoneStoreAlreadyInExclusiveZone
        ModifyZoneTypeStoreAlreadyInExclusiveZone
        NoBankingForPeriod
        DuplicateBankingRecordsForPeriod
        ConversionAlreadyExists
        BadgeNoAlreadyExists
        RegisterIDNotUnique
        CannotInsertCharacteristic
        CannotDeleteCharacteristic
    End Enum

    Private _error As ErrorType
    Public ReadOnly Property [Error]() As ErrorType
        Get
            Return _error
        End Get
    End Property

    Public Sub New(ByVal message As String, ByVal err As ErrorType, ByVal inner As Exception)
        MyBase.New(message, inner)
        _error = err
    End Sub

    Public Sub New(ByVal message As String)
        Me.New(message, ErrorType.Unknown, Nothing)
    End Sub

    Public Sub New(ByVal message As String, ByVal err As ErrorType)
        Me.New(message, err, Nothing)
    End Sub

    Public Sub New()
        Me.New("Data Exception", ErrorType.Unknown, Nothing)
    End Sub

End Class
