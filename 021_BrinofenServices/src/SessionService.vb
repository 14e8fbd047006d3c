Imports Brinofen.Data

''' <summary>
''' Commands queued for a store's POS, picked up through the store's session.
''' </summary>
Public NotInheritable Class SessionService

    Private Sub New()
    End Sub

    Public Enum IposCommandType
        iPOSStaffUpdate
    End Enum

    Public Enum IposCommandStatus
        Pending
        Sent
        Complete
    End Enum

    ''' <summary>
    ''' A command queued for a POS.
    ''' </summary>
    Public Class PosCommand
        Public Property EntityID As Integer
        Public Property CommandType As String
        Public Property Status As IposCommandStatus
    End Class

    ''' <summary>
    ''' The latest command of this type queued for the entity, or Nothing.
    ''' </summary>
    Public Shared Function CheckPosCommand(ByVal entityID As Integer, ByVal commandType As String) As PosCommand
        Using reader As IDataReader = POSSessionData.qryRENVATECPosCommand_GetLast_Reader(entityID, commandType)
            If Not reader.Read() Then Return Nothing
            Return New PosCommand With {.EntityID = entityID, .CommandType = commandType, .Status = CType(Convert.ToInt32(reader("Status")), IposCommandStatus)}
        End Using
    End Function

    ''' <summary>
    ''' Queues a command for the entity's POS, pending until the POS takes it.
    ''' </summary>
    Public Shared Function SendPosCommand(ByVal entityID As Integer, ByVal commandType As String, ByVal commandData As Integer) As Integer
        Return POSSessionData.qryRENVATECPosCommand_Insert(entityID, commandType, commandData, IposCommandStatus.Pending)
    End Function

End Class
