/*
 * Checks how NewPOS talks to NewCMU and how parts of it write and encode data. FakeNewCmu listens
 * on a uniquely named pipe on a background thread. It reads each fixed 444-byte request, records
 * it as text in Requests, and sends the buffer back with a reply field set. A Drop predicate can
 * suppress the reply. The tests run Process against it and compare the recorded requests with the
 * registers file and the report table. Two more tests reach internal types and methods through
 * reflection, to check the business day on a labor row and in an XML-RPC payload.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Pipes;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Xml;
using System.Data.SqlClient;
using Brinofen.Configuration;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.NewPOS
{
    /// <summary>
    /// Answers NewPOS's pipe requests as NewCMU would: the MxServerRequest comes in with the
    /// layout NewCMU reads (444 bytes, ANSI text buffers) and goes back with the reply codes set.
    /// </summary>
    sealed class FakeNewCmu : IDisposable
    {
        /// <summary>
        /// A fresh pipe name for each instance keeps concurrent test instances from answering each
        /// other's clients.
        /// </summary>
        public readonly string PipeName = "newcmu_test_" + Guid.NewGuid().ToString("N");
        /// <summary>
        /// Filled on the server thread and read by the test after Process returns; writes are made
        /// under a lock on the list.
        /// </summary>
        public readonly List<string> Requests = new List<string>();
        /// <summary>
        /// When this returns true for a request, the connection is closed with no reply, so the
        /// client's exchange fails.
        /// </summary>
        public Func<byte[], bool> Drop = r => false;
        readonly Thread _thread;
        /// <summary>
        /// Set by Dispose on the test thread and read by the server thread, hence volatile.
        /// </summary>
        volatile bool _stop;

        public FakeNewCmu()
        {
            // A background thread does not keep the process alive if Dispose never wakes the
            // listener.
            _thread = new Thread(Serve) { IsBackground = true };
            _thread.Start();
        }

        /// <summary>
        /// Reads a fixed-size ASCII field and cuts it at the first NUL, so a 2-byte field holding
        /// "R" and a zero yields "R".
        /// </summary>
        static string Text(byte[] b, int offset, int size)
        {
            var s = Encoding.ASCII.GetString(b, offset, size);
            int end = s.IndexOf('\0');
            return end < 0 ? s : s.Substring(0, end);
        }

        void Serve()
        {
            // The next listener is made before the current one closes, so a client never finds
            // the pipe gone between two requests.
            var next = new NamedPipeServerStream(PipeName, PipeDirection.InOut, NamedPipeServerStream.MaxAllowedServerInstances);
            // Each pass serves one connection, then loops to the listener made for the next
            // client.
            while (!_stop)
            {
                var current = next;
                current.WaitForConnection();
                // Dispose wakes a blocked WaitForConnection by connecting, and that connection is
                // dropped here rather than served.
                if (_stop) { current.Dispose(); return; }
                next = new NamedPipeServerStream(PipeName, PipeDirection.InOut, NamedPipeServerStream.MaxAllowedServerInstances);
                using (var pipe = current)
                {
                    // Read may return fewer bytes than asked, so reading repeats until all 444
                    // bytes arrive or the stream ends.
                    var b = new byte[444];
                    int total = 0, read;
                    while (total < b.Length && (read = pipe.Read(b, total, b.Length - total)) > 0) total += read;
                    // A first field of 1 marks a report request; anything else is treated as a
                    // settings lookup.
                    if (BitConverter.ToInt32(b, 0) == 1)
                    {
                        // The fields at 8 and 12 are report and register, 20 is a 2-byte field, 22
                        // a 10-byte date, 32 a 100-byte path and 132 an integer. This gives the
                        // form "CMU 32 1 R 20240506 path 7" that the tests build.
                        lock (Requests) Requests.Add(string.Format("CMU {0} {1} {2} {3} {4} {5}", BitConverter.ToInt32(b, 8), BitConverter.ToInt32(b, 12),
                            Text(b, 20, 2), Text(b, 22, 10), Text(b, 32, 100), BitConverter.ToInt32(b, 132)));
                        // continue leaves the using block, which disposes the pipe without writing
                        // anything back.
                        if (Drop(b)) continue;
                        BitConverter.GetBytes(0x8FF9F2).CopyTo(b, 136);
                    }
                    else
                    {
                        // The section name sits at 140 and the key at 240, each in 100 bytes.
                        lock (Requests) Requests.Add(string.Format("INI {0}/{1}", Text(b, 140, 100), Text(b, 240, 100)));
                        BitConverter.GetBytes(0).CopyTo(b, 440);
                    }
                    // The whole buffer goes back with only the reply field changed, since NewPOS
                    // reads the answer in the same layout.
                    pipe.Write(b, 0, b.Length);
                    pipe.Flush();
                }
            }
        }

        public void Dispose()
        {
            _stop = true;
            // A throwaway client connection releases WaitForConnection so the thread sees _stop;
            // any failure, such as no listener left, is ignored.
            try { using (var c = new NamedPipeClientStream(".", PipeName)) c.Connect(500); } catch { }
        }
    }

    public class NewPOSTests : IDisposable
    {
        readonly string _dir = Path.Combine(Path.GetTempPath(), "newpos_" + Guid.NewGuid().ToString("N"));
        readonly FakeNewCmu _cmu = new FakeNewCmu();
        readonly string _registers;

        public NewPOSTests()
        {
            Directory.CreateDirectory(_dir);
            _registers = Path.Combine(_dir, "registers.txt");
            // Only registers 1 and 3 get requests, so the line starting with a semicolon and the
            // one with no number produce none.
            File.WriteAllText(_registers, "1,Front\n;2,Old till\nDrive\n3\n");
        }

        public void Dispose()
        {
            _cmu.Dispose();
            Directory.Delete(_dir, true);
        }

        Brinofen.NewPOS.NewPOS Create()
        {
            // The 7 passed last appears as the final field of every report request.
            return new Brinofen.NewPOS.NewPOS(9, "Server=127.0.0.1", Path.Combine(_dir, "export"), _registers, _cmu.PipeName, 7);
        }

        /// <summary>
        /// Maps report numbers to the names NewPOS puts into export file names.
        /// </summary>
        static readonly Dictionary<int, string> Reports = new Dictionary<int, string> {
            { 47, "WWS_InternationalProductMix" }, { 32, "WWS_HourlySales" }, { 39, "WWS_InternationalCash" },
            { 145, "WWS_InternationalCashout" }, { 46, "WWS_AddOnSales" }, { 83, "WWS_NewHourlySales" } };

        string Cmu(int report, int register)
        {
            // For report 32 and register 1 this gives WWS_HourlySales_20240506_1.xml.rar inside
            // the export folder.
            string file = string.Format("{0}_20240506_{1}.xml.rar", Reports[report], register);
            return string.Format("CMU {0} {1} R 20240506 {2} 7", report, register, Path.Combine(_dir, "export", file));
        }

        [Fact]
        public void Process_AsksNewCmuForEachReportOfEachListedRegister()
        {
            var newPos = Create();

            Assert.True(newPos.Process(new DateTime(2024, 5, 6)));

            // The four settings lookups come before any report request.
            var expected = new List<string> { "INI POSOptions/NetSalesCashReportStyle", "INI POSOptions/MenuPriceBasis", "INI KVSInternational/Decimals", "INI KVSInternational/HideDecimals" };
            foreach (var report in Reports.Keys)
            {
                expected.Add(Cmu(report, 1));
                expected.Add(Cmu(report, 3));
            }
            // Compares the exact sequence, so order matters as well as content.
            Assert.Equal(expected, _cmu.Requests);
        }

        [Fact]
        public void Process_StopsAReportAtTheFirstRegisterWhoseExchangeFails()
        {
            var newPos = Create();
            // Only the exchange for report 32 on register 1 goes unanswered.
            _cmu.Drop = b => BitConverter.ToInt32(b, 8) == 32 && BitConverter.ToInt32(b, 12) == 1;

            // Process still returns true even though one exchange failed.
            Assert.True(newPos.Process(new DateTime(2024, 5, 6)));

            Assert.Contains(Cmu(32, 1), _cmu.Requests);
            Assert.DoesNotContain(Cmu(32, 3), _cmu.Requests);
            // Report 32 skips register 3, while other reports still reach register 3.
            Assert.Contains(Cmu(39, 3), _cmu.Requests);
        }

        /// <summary>
        /// Finds the named method at any visibility, static or instance, and invokes it; target is
        /// null for static methods.
        /// </summary>
        static object Call(Type type, object target, string method, params object[] args)
        {
            return type.GetMethod(method, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static | BindingFlags.Instance).Invoke(target, args);
        }

        [Fact]
        public void HourlySalesCloseSummary_KeepsTheBusinessDayOnTheLaborRow()
        {
            // This class does not take the database fixture, so this test sets up the database
            // itself for its own span.
            using (new LiveLinkDatabase())
            {
                // The instance is not kept; it is only constructed before the static connection
                // and transaction calls that follow.
                new Brinofen.NewPOS.NewPOS(9, MxAppSettings.ConnectionString, _registers, "127.0.0.1", 7);
                var assembly = typeof(Brinofen.NewPOS.NewPOS).Assembly;
                var doc = new XmlDocument();
                // A labor record for the period starting at 1130, with 12 crew hours and 9000
                // gross pay.
                doc.LoadXml("<hsa_Record><hsa_PeriodStartTime>1130</hsa_PeriodStartTime><hsa_CrewHoursWorked>12</hsa_CrewHoursWorked><hsa_CrewGrossPay>9000</hsa_CrewGrossPay></hsa_Record>");
                var itemType = assembly.GetType("Brinofen.NewPOS.ReportClasses.HourlySalesItem");
                var item = Activator.CreateInstance(itemType, doc.DocumentElement);

                Call(typeof(Brinofen.NewPOS.NewPOS), null, "OpenConnection");
                Call(typeof(Brinofen.NewPOS.NewPOS), null, "BeginTransaction");
                // The call passes a Close summary at 23:00, register 1, period 11:30, report 32
                // and business day 2024-05-06.
                Call(itemType, item, "AddSummaryItem", Enum.Parse(assembly.GetType("Brinofen.NewPOS.SummaryType"), "Close"), new DateTime(2024, 5, 6, 23, 0, 0), 1,
                    new DateTime(2024, 5, 6, 11, 30, 0), Enum.ToObject(assembly.GetType("Brinofen.NewPOS.ReportClasses.NewPOSReport"), 32), new DateTime(2024, 5, 6), 0, "N");
                // Ends the transaction with true, and the query below expects the row to be in the
                // table.
                Call(typeof(Brinofen.NewPOS.NewPOS), null, "EndTransaction", true);
                Call(typeof(Brinofen.NewPOS.NewPOS), null, "CloseConnection");

                using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
                {
                    connection.Open();
                    // The labor row's PLUCode is expected to hold the business day as yyyyMMdd.
                    Assert.Equal("20240506", new SqlCommand("SELECT PLUCode FROM tbSalesMain WHERE RecordType = 'T'", connection).ExecuteScalar());
                }
            }
        }

        [Fact]
        public void XmlRpcCall_CarriesTheBusinessDayPayloadAsBase64()
        {
            var type = typeof(Brinofen.NewPOS.NewPOS).Assembly.GetType("Brinofen.NewPOS.XmlRPC");
            // The request type is a non-public nested enum, so it is looked up with NonPublic and
            // made from its value 2.
            var request = Enum.ToObject(type.GetNestedType("XMLRequestType", BindingFlags.NonPublic), 2);
            var doc = new XmlDocument();
            // Passing true to Activator allows the non-public constructor; CreateXML returns the
            // request document as a string.
            doc.LoadXml((string)Call(type, Activator.CreateInstance(type, true), "CreateXML", request, 32, 1, new DateTime(2024, 5, 6), 7, 1));

            // The payload inside the base64 element is decoded as ASCII before its content is
            // checked.
            string payload = Encoding.ASCII.GetString(Convert.FromBase64String(doc.SelectSingleNode("//base64").InnerText));
            Assert.Contains("<businessday>20240506</businessday>", payload);
        }
    }
}
