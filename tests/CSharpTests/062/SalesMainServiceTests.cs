/*
 * Calls SalesMainService and SessionCommandService directly against the fixture database. The
 * tests insert a transaction's records and skip a repeated version, reverse a stored transaction
 * whose amount changed, and store a session command response that is queued for sync. Each test
 * uses its own transaction IDs because the class shares one database.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.BusinessObjects;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Data.LiveLink;
using Brinofen.Services.LiveLink;
using Xunit;

namespace LiveLink.Tests.ServicesLiveLink
{
    /// <summary>
    /// The LiveLink data stack through the SQL Server stand-in: sales records as the imports write
    /// them, and a session command response as the DORLEZA and InTouch imports hand it back.
    /// </summary>
    public class SalesMainServiceTests : IClassFixture<LiveLinkDatabase>
    {
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        private static readonly DateTime Time = new DateTime(2024, 3, 5, 12, 30, 0);

        /// <summary>
        /// Only the record type, transaction ID, sequence numbers and amount vary. parentSequenceNo
        /// points at another record's sequenceNo in the same insert.
        /// </summary>
        private static Sales Record(string recordType, long transactionId, int sequenceNo, long parentSequenceNo, decimal amount)
        {
            return new Sales(0, recordType, transactionId, "Sales", 7, 1, "2024-03-05 12:30:00", 1, amount, 3, "Ann", string.Empty, 0, 0, "Item", sequenceNo, 0, 0, 0m, string.Empty, DateTime.Now, "Sales", transactionId, 0, null, parentSequenceNo, Day);
        }

        [Fact]
        public void Insert_WritesATransactionVersionOnce_AndLinksChildrenToTheirParentsNewIds()
        {
            // The third record's parentSequenceNo of 1 points at the second record, whose
            // sequenceNo is 1.
            Assert.True(SalesMainService.Insert(new List<Sales> { Record("H", 1001, 0, 0, 10m), Record("I", 1001, 1, 0, 6m), Record("I", 1001, 2, 1, 4m) }));
            // The same version again is a duplicate: skipped, and still a success.
            Assert.True(SalesMainService.Insert(new List<Sales> { Record("H", 1001, 0, 0, 99m) }));

            SalesList stored = SalesMainService.GetTransactionRecords(7, Day, 1, 1001, 0);
            // The amount of 99 is missing, so the repeated version left the stored rows unchanged.
            Assert.Equal(new[] { 10m, 6m, 4m }, stored.Select(s => s.PollAmount));
            // The child's parent link is expected to hold the parent's new SalesMainID, not its
            // sequence number.
            Assert.Equal(stored[1].SalesMainID, stored[2].ParentId);
            Assert.True(SalesMainService.CheckTransactionExists(7, Day, 1, 1001));
        }

        [Fact]
        public void ReversePreviousTransaction_KeepsAnUnchangedCheck_AndReversesAChangedOneBeforeItsNextVersion()
        {
            Assert.True(SalesMainService.Insert(new List<Sales> { Record("H", 2002, 0, 0, 10m), Record("I", 2002, 1, 0, 10m) }));
            // Starts at -1 and is filled in by the call through ref.
            int version = -1;

            // An unchanged amount of 10 returns false, so no reversal is made.
            Assert.False(SalesMainService.ReversePreviousTransactionOnTransactionTimeChange(7, Day, 1, 2002, Time, 10m, 0m, string.Empty, 3, false, ref version));
            // An amount of 12 changes the check, so the call returns true and sets version to 2.
            Assert.True(SalesMainService.ReversePreviousTransactionOnTransactionTimeChange(7, Day, 1, 2002, Time, 12m, 0m, string.Empty, 3, false, ref version));

            Assert.Equal(2, version);
            Assert.Equal(1, SalesMainService.GetLastTransactionVersion(7, Day, 1, 2002, null));
            // Version 1 holds the two stored records negated, 10 becoming -10.
            Assert.Equal(new[] { -10m, -10m }, SalesMainService.GetTransactionRecords(7, Day, 1, 2002, 1).Select(s => s.PollAmount));
            // A transaction that was never stored reports version -1.
            Assert.Equal(-1, SalesMainService.GetLastTransactionVersion(7, Day, 1, 3003, null));
        }

        [Fact]
        public void InsertResponse_StoresTheResponseAndQueuesItForTheLiveSyncSender()
        {
            // The ID starts null. The test later reads .Value, so InsertResponse must fill it in.
            var response = new SessionCommandResponse(null, 41, 7, "TILL1", 5, Day, "<Command/>", 1, Day);

            Assert.True(SessionCommandService.InsertResponse(response));

            SessionCommandResponse stored = SessionCommandService.GetResponseByID(response.SessionCommandResponseID.Value);
            Assert.Equal(41, stored.SessionCommandID);
            Assert.Equal("<Command/>", stored.Response);
            // The row queued for sync must point at the new response ID with the repository's sync
            // type.
            Assert.Contains(LiveSyncService.ListUnsynced(), s => s.HeaderID == response.SessionCommandResponseID && s.Type == SessionCommandRepository.LiveSyncType);
        }
    }
}
