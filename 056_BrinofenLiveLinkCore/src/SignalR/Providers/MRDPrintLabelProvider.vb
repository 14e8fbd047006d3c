Imports System.Data.SqlClient
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Brinofen.POS.Common

Namespace SignalR.Providers
    ''' <summary>
    ''' Hands the label to the MRD device through its database: one MPNC_TXN row (modSetup
    ''' GenerateMPNC_TXNTable) per request, keyed by the cooked item id.
    ''' </summary>
    Public Class MRDPrintLabelProvider
        Implements IPrintLabelProvider

        Private ReadOnly _descriptionMapper As New PrintLabelCustomItemDescriptionByCodeMapper()

        Public Sub New()
            _descriptionMapper.TryParseMappings()
        End Sub

        Public Function PrintLabel(request As PrintLabelRequest, result As PrintLabelRequestResult) As Boolean Implements IPrintLabelProvider.PrintLabel
            ' Set before the insert, so the result names the device even when the database call
            ' throws.
            result.DeviceId = LiveLinkConfiguration.MRDDeviceID.ToString()
            Using connection As New SqlConnection(LiveLinkConfiguration.MRDConnectionString)
                Using command As New SqlCommand("INSERT INTO MPNC_TXN (RECID, MRD, QTY, MADE_ON, EXPIRY_ON, LOT, CREATED_ON, DEVICE_ID) VALUES (@RecId, @Mrd, @Qty, @MadeOn, @ExpiryOn, @Lot, @CreatedOn, @DeviceId)", connection)
                    command.Parameters.AddWithValue("@RecId", request.Id)
                    ' The MRD column gets the mapped item description, not a property of the
                    ' request.
                    command.Parameters.AddWithValue("@Mrd", _descriptionMapper.LookupItemDescriptionForContext(request))
                    command.Parameters.AddWithValue("@Qty", CInt(request.PrintQuantity))
                    ' Times are stored as four-digit text with the date dropped, e.g. 14:05
                    ' becomes "1405". Expiry below uses the same form.
                    command.Parameters.AddWithValue("@MadeOn", request.CookedTime.ToString("HHmm"))
                    command.Parameters.AddWithValue("@ExpiryOn", request.HoldEndTime.ToString("HHmm"))
                    ' BatchNo must convert to Integer, or CInt throws before anything is written.
                    command.Parameters.AddWithValue("@Lot", CInt(request.BatchNo))
                    ' .Date stores the business day at midnight, dropping any time part.
                    command.Parameters.AddWithValue("@CreatedOn", request.BusinessDay.Date)
                    command.Parameters.AddWithValue("@DeviceId", LiveLinkConfiguration.MRDDeviceID)
                    ' Opened only after all parameters are built. Both Using blocks close it even
                    ' when the insert throws.
                    connection.Open()
                    ' True only when exactly one row was inserted. SQL errors such as a duplicate
                    ' RECID propagate as exceptions rather than returning False.
                    Return command.ExecuteNonQuery() = 1
                End Using
            End Using
        End Function
    End Class
End Namespace
