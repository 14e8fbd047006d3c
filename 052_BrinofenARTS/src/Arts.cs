/*
 * Reads a time-and-attendance XML file and turns each worker's first time punch into a sales
 * record of type "T". ProcessExport loads the file and deserializes the TimePunches element into a
 * TimePunches object. GetTimeAndAttendanceRecord is then called once per worker: it validates the
 * record, takes the first punch, and fills a SalesMainDetail. Transaction IDs come from a static
 * counter shared by all callers in the process.
 */
namespace Brinofen.ARTS
{
    using System;
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Serialization;
    using System.Threading;

    /// <summary>
    ///     Class to import ARTS XML defintion to sales Data Structure to be used to import time and attendace
    /// </summary>

    public class ARTSTimeAndAttendanceXML
    {
        private string XmlFileName { get; set; }

        public ARTSTimeAndAttendanceXML(string xmlFileName)
        {
            XmlFileName = xmlFileName;
        }

        public TimePunches ProcessExport()
        {
            var timePunches = new TimePunches();

            try
            {
                // Create the working XmlDocument and Namespace Manager
                var xmlDoc = new XmlDocument();
                // Load reads the file path given to the constructor; a missing or malformed file
                // throws here and is wrapped by the catch below.
                xmlDoc.Load(XmlFileName);

                var nsMgr = new XmlNamespaceManager(xmlDoc.NameTable);
                if (xmlDoc.DocumentElement == null)
                {
                    throw new Exceptions.ArtsXmlException("Invalid XML document - missing Transaction root element", this.XmlFileName);
                }

                // The document element's own namespace is bound to the "ns" prefix, so the XPath
                // below matches whatever namespace the file declares.
                nsMgr.AddNamespace("ns", xmlDoc.DocumentElement.NamespaceURI);

                //Only test for 'TimePunches' Root element
                if (xmlDoc.DocumentElement.Name == "TimePunches")
                {
                    // The element names checked above take no namespace, but this query is
                    // namespace-qualified. Only the first match is deserialized, and any further
                    // TimePunches elements are ignored.
                    var xmlTimePunchesNodes = xmlDoc.SelectNodes("//ns:TimePunches", nsMgr);
                    if (xmlTimePunchesNodes == null || xmlTimePunchesNodes.Count == 0)
                    {
                        throw new Exceptions.ArtsXmlException("Invalid XML document - No TimePunch elements", this.XmlFileName);
                    }

                    var xmlSerializer = new XmlSerializer(typeof(TimePunches));
                    using (var nodeReader = new XmlNodeReader(xmlTimePunchesNodes[0]))
                    {
                        var timePunch = (TimePunches)xmlSerializer.Deserialize(nodeReader);

                        var timePuncheslist = new List<WorkerType>();
                        if (timePunch.Worker != null)
                        {
                            foreach (var punch in timePunch.Worker)
                            {
                                timePuncheslist.Add(punch);
                            }
                        }

                        // If Worker is null or empty, even OutletID is left unset, and the caller
                        // gets an empty TimePunches.
                        if (timePuncheslist.Count > 0)
                        {
                            timePunches.OutletID = timePunch.OutletID;
                            timePunches.Worker = timePuncheslist.ToArray();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Every exception raised in the try block is wrapped in this one exception type,
                // with the original as the inner exception. That includes the ArtsXmlException
                // thrown above.
                throw new Exceptions.ArtsFileProcessException(string.Format("Failed to open transaction xml file [{0}].", XmlFileName), XmlFileName, ex);
            }

            // A file whose root element is not TimePunches does not throw; it returns an empty
            // TimePunches.
            return timePunches;
        }

    }

    /// <summary>
    ///     Class that helps in converting  from Arts Time and Attendace Definition to sales Datastructure
    /// </summary>
    public class ARTSTimeAndAttendanceRecords
    {
        /// <summary>
        /// Returns true or throws; it never returns false. It requires a worker identification, at
        /// least one punch, and a WorkerID that parses as an int.
        /// </summary>
        private static bool ValidateTheWorkerTypeRecord(WorkerType workerRecord, int entityId)
        {
            if (workerRecord == null || workerRecord.WorkerIdentification == null)
                throw new Exception("Error importing the time and attendace record.Invalid worker");
            if (workerRecord.TimePunch == null || workerRecord.TimePunch.Length == 0)
                throw new Exception("Error importing the time and attendace record. Time punch has to have a valid value");

            var timePunch = workerRecord.TimePunch[0];
            var workerIdentification = workerRecord.WorkerIdentification;

            int clerkId;
            if (!int.TryParse(workerIdentification.WorkerID, out clerkId))
            {
                var errMsg = string.Format("Error importing the time and attendace record. The ClerkId for ClerkName '{0}' should be an integer value \r\nEntityId: {1},  PollDate: {2}, RecordSubType: {3} ", GetWorkerName(workerIdentification), entityId,
                                        timePunch.PunchDateTime.ToString("yyyy-MM-dd HH:mm:ss"), timePunch.ReasonCode.Name);
                throw new Exception(errMsg);
            }

            return true;
        }

        /// <summary>
        /// Holds the last ID handed out by NextTransactionId, shared across all threads.
        /// </summary>
        private static long lastTransactionId;

        private static long NextTransactionId()
        {
            while (true)
            {
                var last = Interlocked.Read(ref lastTransactionId);
                // Example: if last is 1000 and Now.Ticks is also 1000, next becomes 1001; if
                // Now.Ticks is 5000, next becomes 5000.
                var next = Math.Max(DateTime.Now.Ticks, last + 1);
                // The swap succeeds only if no other thread changed the value since the read;
                // otherwise the loop rereads and retries. This keeps every returned ID unique and
                // rising.
                if (Interlocked.CompareExchange(ref lastTransactionId, next, last) == last)
                    return next;
            }
        }

        private static string GetWorkerName(WorkerTypeWorkerIdentification workerIdentification)
        {
            // Uses only the first Name entry; if Name is missing or empty, the result is an empty
            // string.
            if (workerIdentification.Name != null && workerIdentification.Name.Name != null && workerIdentification.Name.Name.Length > 0)
                return workerIdentification.Name.Name[0].Value ?? string.Empty;

            return string.Empty;
        }

        /// <summary>
        ///     Method that helps in converting  from Arts Time and Attendace Definition to sales Datastructure
        /// </summary>
        /// <param name="workerRecord"></param>
        /// <param name="entityId"></param>
        /// <returns></returns>
        public static SalesMainDetail GetTimeAndAttendanceRecord(WorkerType workerRecord, int entityId)
        {
            var salesMain = new SalesMainDetail();

            if (ValidateTheWorkerTypeRecord(workerRecord, entityId))
            {
                // Only the first punch in the array is turned into a record; any later punches are
                // ignored.
                var timePunch = workerRecord.TimePunch[0];
                var workerIdentification = workerRecord.WorkerIdentification;

                // TransactionID is the current tick count, raised past the last ID handed out so
                // two records built within the same clock tick still get distinct IDs.
                salesMain.TransactionID = NextTransactionId();
                salesMain.RegisterID = 0;
                salesMain.RecordType = "T";
                salesMain.RecordSubType = timePunch.ReasonCode.Name;
                salesMain.EntityID = entityId;
                salesMain.PollDate = timePunch.PunchDateTime.ToString("yyyy-MM-dd HH:mm:ss");
                salesMain.PollCount = 0;
                salesMain.PollAmount = 0;
                salesMain.DateAdded = DateTime.Now;
                salesMain.Synced = 0;
                salesMain.ApplyTax = 0;
                salesMain.ClerkName = GetWorkerName(workerIdentification);
                // int.Parse here runs only after ValidateTheWorkerTypeRecord has checked that
                // WorkerID parses.
                salesMain.ClerkID = int.Parse(workerIdentification.WorkerID);

            }

            return salesMain;
        }

    }
}
