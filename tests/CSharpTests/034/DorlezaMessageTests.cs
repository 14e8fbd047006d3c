/*
 * Round-trips DORLEZA messages through their XML forms. A LiveLinkPOSCommand is written with
 * ToString and read back with Parse. POSControl and SOS_POLL_MESSAGE documents are read with
 * POSControl.DeserializeData and written again with FormatXML. The facts check that fields survive
 * the trip, and that Parse throws on an unknown command type.
 */
using System;
using Brinofen.BusinessObjects.DORLEZA;
using Xunit;

namespace LiveLink.CSharpTests.DORLEZA
{
    public class DorlezaMessageTests
    {
        /// <summary>
        /// Errors holds a bare Message before an Error element with ReturnCode 42.
        /// ParseErrorDetails is expected to report the nested Error's message and code, not the
        /// bare message.
        /// </summary>
        private const string SampleResponse = @"<POSControl>
  <Date>03/05/2024</Date>
  <Time>14:07:09</Time>
  <Command>
    <Type>EOD</Type>
    <MxRetry>1</MxRetry>
    <MxRetryTotal>3</MxRetryTotal>
    <Parameters>
      <BusinessDate>03/05/2024</BusinessDate>
      <Status>failed</Status>
      <Errors>
        <Message>Drawer open</Message>
        <Error><ReturnCode>42</ReturnCode><Message>Cashier still signed on</Message></Error>
      </Errors>
    </Parameters>
  </Command>
  <MxData>
    <MxMessageID>77</MxMessageID>
    <MxSource>Online</MxSource>
    <MxType>DayClose</MxType>
    <MxCommands>
      <Command><Type>VerifyEODPreconditions</Type><MxExecutionOrder>1</MxExecutionOrder></Command>
      <Command><Type>EOD</Type><MxExecutionOrder>2</MxExecutionOrder></Command>
    </MxCommands>
  </MxData>
</POSControl>";

        [Fact]
        public void ServerCommandWrittenAndParsedBack()
        {
            var command = LiveLinkPOSCommand.Create(MxCommandType.DayOpen);
            // The time of day survives the round trip: Value2 reads back as year-month-day
            // followed by 14:07:09 on a 24-hour clock.
            command.AddParameter(MxParameterType.BusinessDate, new DateTime(2024, 3, 5, 14, 7, 9));

            var xml = command.ToString();
            var parsed = LiveLinkPOSCommand.Parse(xml);

            Assert.Contains("<CommandType>DayOpen</CommandType>", xml);
            Assert.Equal(MxCommandType.DayOpen, parsed.CommandType);
            Assert.Equal(MxParameterType.BusinessDate, parsed.MxParameterCollection[0].Name);
            Assert.Equal("2024-03-05 14:07:09", parsed.MxParameterCollection[0].Value2);
        }

        [Fact]
        public void ControllerResponseReadAndWrittenBack()
        {
            var response = POSControl.DeserializeData<POSControl>(SampleResponse);

            string message;
            int code;
            response.Command.Parameters.ParseErrorDetails(out message, out code);
            Assert.Equal("Cashier still signed on", message);
            Assert.Equal(42, code);
            Assert.Equal(CommandType.EOD, response.Command.Type);
            Assert.Equal(MxCommandType.DayClose, response.MxData.MxType);
            Assert.Equal(CommandType.EOD, response.MxData.MxCommands[1].Type);

            // The response is written back with FormatXML(…, false) and read again, so the asserts
            // below check fields that have passed in both directions.
            var again = POSControl.DeserializeData<POSControl>(POSControl.FormatXML(response, false));
            Assert.Equal("failed", again.Command.Parameters.Status);
            Assert.Equal(3, again.Command.MxRetryTotal);
            Assert.Equal(77, again.MxData.MxMessageID);
            Assert.Equal(2, again.MxData.MxCommands.Count);
        }

        [Fact]
        public void SpeedOfServicePollReadAndWrittenBack()
        {
            const string poll = "<SOS_POLL_MESSAGE><SOS_DATA><TICKET>15</TICKET><EVENT>ORDER</EVENT>"
                + "<DATETIME1>2024-03-05T12:00:00</DATETIME1><LANE>2</LANE></SOS_DATA></SOS_POLL_MESSAGE>";

            var read = POSControl.DeserializeData<SOS_POLL_MESSAGE>(poll);
            // This time FormatXML is called with true, and the single SOS_DATA entry must come
            // back with its ticket, event, lane and time unchanged.
            var again = POSControl.DeserializeData<SOS_POLL_MESSAGE>(POSControl.FormatXML(read, true));

            Assert.Equal(1, again.Count);
            Assert.Equal("ORDER", again[0].EVENT);
            Assert.Equal(15, again[0].TICKET);
            Assert.Equal(2, again[0].LANE);
            Assert.Equal(new DateTime(2024, 3, 5, 12, 0, 0), again[0].DATETIME1);
        }

        [Fact]
        public void CommandOfUnknownTypeIsRefused()
        {
            // Assert.Throws passes only for exactly InvalidOperationException, not for a type
            // derived from it.
            Assert.Throws<InvalidOperationException>(() =>
                LiveLinkPOSCommand.Parse("<LiveLinkPOSCommand><CommandType>Reboot</CommandType></LiveLinkPOSCommand>"));
        }
    }
}
