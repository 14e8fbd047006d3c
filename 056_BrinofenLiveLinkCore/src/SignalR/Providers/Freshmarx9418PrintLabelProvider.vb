Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Brinofen.POS.Common

Namespace SignalR.Providers
    ''' <summary>
    ''' Sends the label to a Freshmarx 9418 printer over TCP (Freshmarx9418ConnectionString is
    ''' host:port): the printer header, then the label format alias and its variable data once
    ''' per label. Freshmarx9418VariableDataX is the variable data with {Property} or
    ''' {Property:format} fields of the request, e.g. "{ItemCode},{CookedTime:HH:mm}".
    ''' </summary>
    Public Class Freshmarx9418PrintLabelProvider
        Implements IPrintLabelProvider

        Private ReadOnly _descriptionMapper As New PrintLabelCustomItemDescriptionByCodeMapper()
        Private ReadOnly _options As Freshmarx9418PrintCommandOptions

        Public Sub New()
            _descriptionMapper.TryParseMappings()
            ' Header and alias are read from configuration once, here. The variable-data template
            ' is read inside the lambda, so each label uses its current value.
            _options = New Freshmarx9418PrintCommandOptions With {
                .FormatNameAlias = LiveLinkConfiguration.Freshmarx9418FormatNameAlias,
                .PrinterHeader = LiveLinkConfiguration.Freshmarx9418PrinterHeader,
                .CreateVariableDataX = Function(request) FillFields(LiveLinkConfiguration.Freshmarx9418VariableDataX, request)}
        End Sub

        Public Function PrintLabel(request As PrintLabelRequest, result As PrintLabelRequestResult) As Boolean Implements IPrintLabelProvider.PrintLabel
            ' The command is the header once, then alias plus variable data per label. With
            ' PrintQuantity 3 it is header, alias, data, alias, data, alias, data.
            Dim command As New StringBuilder(_options.PrinterHeader)
            ' Math.Max sends one label when the quantity is zero or negative.
            For label As Integer = 1 To Math.Max(1, CInt(request.PrintQuantity))
                command.Append(_options.FormatNameAlias).Append(_options.CreateVariableDataX(request))
            Next
            ' The setting must be host:port. Without a colon address(1) does not exist and an
            ' IndexOutOfRangeException is thrown, and a non-numeric port fails in CInt.
            Dim address() As String = LiveLinkConfiguration.Freshmarx9418ConnectionString.Split(":"c)
            Using client As New TcpClient(address(0), CInt(address(1)))
                ' Encoding.ASCII turns each character outside ASCII, such as an accented
                ' description, into "?".
                Dim bytes() As Byte = Encoding.ASCII.GetBytes(command.ToString())
                ' Nothing is read back from the printer.
                client.GetStream().Write(bytes, 0, bytes.Length)
            End Using
            result.DeviceId = LiveLinkConfiguration.Freshmarx9418ConnectionString
            ' True only means the bytes were written to the socket without an exception.
            Return True
        End Function

        Private Function FillFields(template As String, request As PrintLabelRequest) As String
            ' Group 1 is the property name. Group 2 is an optional format running to the next "}".
            ' In "{CookedTime:HH:mm}" group 1 is CookedTime and group 2 is "HH:mm", since the
            ' first colon splits them. A null template yields an empty string.
            Return Regex.Replace(If(template, String.Empty), "\{(\w+)(?::([^}]*))?\}",
                Function(m)
                    If m.Groups(1).Value = "ItemDescription" Then Return _descriptionMapper.LookupItemDescriptionForContext(request)
                    ' The name must be an exact public property of PrintLabelRequest, or
                    ' GetProperty gives Nothing and GetValue throws.
                    Dim value As Object = GetType(PrintLabelRequest).GetProperty(m.Groups(1).Value).GetValue(request)
                    ' The format is spliced into a composite format. For 14:05, "{0:HH:mm}" gives
                    ' "14:05". A format cannot contain "}", because group 2 stops there.
                    Return If(m.Groups(2).Success, String.Format("{0:" & m.Groups(2).Value & "}", value), Convert.ToString(value))
                End Function)
        End Function
    End Class
End Namespace
