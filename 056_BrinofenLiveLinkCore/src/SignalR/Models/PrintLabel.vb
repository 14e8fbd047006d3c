Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Threading

Namespace SignalR.Models

    ''' <summary>
    ''' Batch data for one cooked-item label. The read-only properties below derive label times and
    ''' quantities from the received fields.
    ''' </summary>
    Public Class PrintLabelRequest

        ''' <summary>
        ''' Unique cooked item ID from LiveLink
        ''' </summary>
        ''' <returns></returns>
        Public Property Id As Long

        ''' <summary>
        ''' LiveLink database partition key
        ''' </summary>
        ''' <returns></returns>
        Public Property PartitionKey As Short

        ''' <summary>
        ''' LiveLink EntityId, usually, the Store Identifier
        ''' </summary>
        ''' <returns></returns>
        Public Property EntityId As Long

        ''' <summary>
        ''' LiveLink BusinessDay (with time being that of the store's LiveLink setting for start-of-new-business-day)
        ''' </summary>
        ''' <returns></returns>
        Public Property BusinessDay As Date

        ''' <summary>
        ''' LiveLink ItemId
        ''' </summary>
        ''' <returns></returns>
        Public Property ItemId As Long

        ''' <summary>
        ''' Product Identifier to be printed on the Item Label. In the case of a national brand label like Coca-Cola, this is the UPC of the Item. For our stores, we want to print the PLU (e.g. 4011) of the Item for the Item Label.
        ''' </summary>
        ''' <returns></returns>
        Public Property ItemCode As String

        ''' <summary>
        ''' Description to be printed on the Item Label. This value is determined by a setting in the LiveLink config file and sent over in the PrintLabelRequest from the server to the client instead of just assuming that the Description that LiveLink would print the label with would be the desired Description.
        ''' </summary>
        ''' <returns></returns>
        Public Property ItemDescription As String

        ''' <summary>
        ''' Nth batch of food that is cooked in a business day
        ''' </summary>
        ''' <returns></returns>
        Public Property BatchNo As Short

        ''' <summary>
        ''' Current batch cook start time.  When we sum the cooked column over all the cooked deltas within a business day, the start time of the next print would be the cook end time of the previous print.
        ''' </summary>
        ''' <returns></returns>
        Public Property StartTime As Date

        ''' <summary>
        ''' DateTime when the cook-batch was completed. This time is important as this is the actual start-time from when the cooked quantity is put-on-Hold in the Holding Cabinet. This will tie-in to the Hold-time Alarm that goes off based on the TimeOnHold
        ''' </summary>
        ''' <returns></returns>
        Public Property CookedTime As Date


        ''' <summary>
        ''' HoldEndTime, excluding NearExpiry and Expired Periods. For a typical store, it will just be the CookedTime + HoldMinutes. In other cases, this is CookedTime + HoldMinutes + TimeInSalsaStationMinutes + TimeInSidekicksCabinetMinutes.
        ''' </summary>
        ''' <returns></returns>
        Public Property HoldEndTime As Date

        ''' <summary>
        ''' Last LiveLink Heartbeat time for realtime version (lags real time a bit).
        ''' </summary>
        ''' <returns></returns>
        Public Property SyncTime As Date

        ''' <summary>
        ''' Amount of product cooked (e.g 6 gallons)
        ''' </summary>
        ''' <returns></returns>
        Public Property CookedQuantity As Double


        ''' <summary>
        ''' The Amount of product on Hold (will start to decrease once it has been on Hold longer than the HoldTime)
        ''' </summary>
        ''' <returns></returns>
        Public Property OnHoldQuantity As Double


        ''' <summary>
        ''' Number of labels to print (example, 25 for chips (one package per bag))
        ''' </summary>
        ''' <returns></returns>
        Public Property PrintQuantity As Short


        ''' <summary>
        ''' Set to what is received from LiveLink (e.g. GAL).  In MSU, this would mean we need to know the conversion ratio between the UOM that we might receive from LiveLink vs. what we might consider to be the SAP Measuring-Unit. MSU in our case is the OZ.
        ''' </summary>
        ''' <returns></returns>
        Public Property UnitOfMeasure As String

        ''' <summary>
        ''' Cook Time Seconds is the Amount of time from ‘Start of dropping product into the Fry-Fyer’ to ‘Product Ready for Hold’.
        ''' </summary>
        ''' <returns></returns>
        Public Property CookTimeSeconds As Integer


        ''' <summary>
        ''' Amount of time the item is in a hold cabinet before expiring.
        ''' </summary>
        ''' <returns></returns>
        Public Property HoldTimeMinutes As Integer


        ''' <summary>
        ''' Part of the HoldTime that can be considered Fresh,
        ''' </summary>
        ''' <returns></returns>
        Public Property FreshTimeMinutes As Integer


        ''' <summary>
        ''' Number of minutes the item is 'Near Expiry', it is the last part of the Hold-Time
        ''' </summary>
        ''' <returns></returns>
        Public Property NearExpiryMinutes As Integer


        ''' <summary>
        ''' Batch size for which we need to round the prints, so that they are easier to discard in the event of an Item Recall.
        ''' </summary>
        ''' <returns></returns>
        Public Property Divisor As Integer


        ''' <summary>
        ''' Unique Id of the request, we need to avoid generating duplicate tasks for the same request, i.e. a cmd#20 was sent for the same request more than once and we end up with duplicate tasks in SAP.
        ''' </summary>
        ''' <returns></returns>
        Public Property UniqueRequestId As String


        ''' <summary>
        ''' This is the planned cook finish, counted from StartTime. It can differ from the recorded
        ''' CookedTime.
        ''' </summary>
        Public ReadOnly Property ExpectedCookedTime As Date
            Get
                Return StartTime.AddSeconds(CookTimeSeconds)
            End Get
        End Property

        ''' <summary>
        ''' Uses HoldTimeMinutes alone, so it leaves out any extra station minutes that HoldEndTime
        ''' may include.
        ''' </summary>
        Public ReadOnly Property ExpectedHoldEndTime As Date
            Get
                Return CookedTime.AddMinutes(HoldTimeMinutes)
            End Get
        End Property

        ''' <summary>
        ''' Counted from CookedTime rather than StartTime, so time spent cooking does not shorten
        ''' the fresh period.
        ''' </summary>
        Public ReadOnly Property FreshUntilTime As Date
            Get
                Return CookedTime.AddMinutes(FreshTimeMinutes)
            End Get
        End Property

        ''' <summary>
        ''' Counts back from the received HoldEndTime, not from ExpectedHoldEndTime. Example:
        ''' HoldEndTime 14:30 and NearExpiryMinutes 10 give 14:20.
        ''' </summary>
        Public ReadOnly Property NearExpiryTime As Date
            Get
                Return HoldEndTime.AddMinutes(-NearExpiryMinutes)
            End Get
        End Property

        ''' <summary>
        ''' CookedQuantity rounded up to the next whole multiple of Divisor, so labels cover full
        ''' batches. Example: 6.2 with Divisor 2 gives 8, while 6.0 stays 6.
        ''' </summary>
        Public ReadOnly Property DivisorCookedQuantity As Double
            Get
                ' Without this guard the division yields infinity or NaN and CInt throws
                ' OverflowException. A zero Divisor therefore yields 0.
                If Divisor = 0 Then
                    Return 0
                End If

                ' CInt throws OverflowException if the quotient is outside the Integer range.
                Dim proportion As Integer = CInt(Math.Floor(CookedQuantity / Divisor))
                ' The 0.001 tolerance stops floating-point noise from pushing an exact multiple up
                ' a batch. Example: 6.0005 with Divisor 2 stays 6.
                If Math.Abs((proportion * Divisor) - CookedQuantity) > 0.001 Then
                    Return Divisor * (proportion + 1)
                Else
                    Return Divisor * proportion
                End If
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Reply to a PrintLabelRequest. ErrorMessage carries the failure details.
    ''' </summary>
    Public Class PrintLabelRequestResult

        ''' <summary>
        ''' LiveLink database partition key
        ''' </summary>
        ''' <returns></returns>
        Public Property PartitionKey As Short


        ''' <summary>
        ''' LiveLink sequence device number (each store has it own range of device numbers starting with 7000).
        ''' </summary>
        ''' <returns></returns>
        Public Property DeviceId As String


        ''' <summary>
        ''' We would set the 'Error' message/details in case of any errors we get from SAP, e.g. SAP credentials issue, wrong SAP PlantId assigned to the store and hence there is an error, wrong SAP UOM Unit ('GAL')
        ''' </summary>
        ''' <returns></returns>
        Public Property ErrorMessage As String

    End Class


    ' Cmd#20 to LiveLink: PrintLabel command to LiveLink, any successful Cmd#20 to LiveLink should ideally get an immediate Cmd#21 response from LiveLink stating successful processing of the request.
    Public Class LiveLinkCommandRequest

        ''' <summary>
        ''' Accepted Command codes for LiveLink
        ''' </summary>
        ''' <returns></returns>
        Public Property Command As LiveLinkCommand

        ''' <summary>
        ''' Unique identifier for each LiveLink Command initiated by the Middlewares
        ''' </summary>
        ''' <returns></returns>
        Public Property CommandId As Long


        ''' <summary>
        ''' Base64 encoded JSON string of PrintLabelRequest
        ''' </summary>
        ''' <returns></returns>
        Public Property Data As String

    End Class


    ' Cmd#21 from LiveLink: Response to the PrintLabel command from the CAP server to LiveLink, used by CAP to notify of successful or unsuccessful processing.
    Public Class LiveLinkCommandResponse

        ''' <summary>
        ''' LiveLink command that triggered this response.
        ''' </summary>
        ''' <returns></returns>
        Public Property Command As LiveLinkCommand

        ''' <summary>
        ''' Unique identifier for each LiveLink Command sent out, should match the CommandId in the initiating LiveLinkCommandRequest
        ''' </summary>
        ''' <returns></returns>
        Public Property CommandId As Long


        ''' <summary>
        ''' Status of a processed Command
        ''' </summary>
        ''' <returns></returns>
        Public Property Status As LiveLinkCommandStatus


        ''' <summary>
        ''' Base64 encoded JSON string of any requested data.
        ''' </summary>
        ''' <returns></returns>
        Public Property Data As String

    End Class

End Namespace
