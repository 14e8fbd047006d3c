// Stands in for TLDServ, PAR's TLD server: the COM server on the POS back office that captures the terminals'
// transaction log data (TLD) and keeps it per business day. A plain stand-in for the interop's coclasses to reach
// (051's PARTld and PARTldDays hand on to PARTld and PARTldDays here). Its business days are the files of
// PARTld.DayFolder (by default the TLD folder beside the program), one per day, named yyyyMMdd with any extension,
// one data packet a line. It captures nothing live: recovering a day hands that day's packets to every capturing
// server's RecoveryIndication, as the server does once a recovery has gathered them: later, on a thread of its own,
// after StartRecovery has returned.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using TLDSERVLib;

namespace TLDServ
{
    public class PARTld : TLDSERVLib.PARTld
    {
        public static string DayFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TLD");

        internal static readonly List<PARTld> Capturing = new List<PARTld>();
        private readonly DateTime _created = DateTime.Now;

        public void StartCapture(PAR_CAP_TYPE CaptureType)
        {
            lock (Capturing)
                Capturing.Add(this);
        }

        public void EndCapture()
        {
            lock (Capturing)
                Capturing.Remove(this);
        }

        public void InjectMessage(int MessageType, int MessageParam, DateTime Date, string String)
        {
        }

        public int Status => 0;
        public string Version => "stand-in";
        public int UpTime => (int)(DateTime.Now - _created).TotalSeconds;
        public int TimeToLive { get; set; }
        public int POSOpened => Capturing.Contains(this) ? 1 : 0;
        public int LogLevel { get; set; }
        public bool AutoRecoverAtClose { get; set; }
        public int AutoRecoveryDelay { get; set; }

        public event _IPARTldEvents_DataEventEventHandler DataEvent;
        public event _IPARTldEvents_ErrorEventEventHandler ErrorEvent;
        public event _IPARTldEvents_RecoveryIndicationEventHandler RecoveryIndication;

        internal void Recovered(PARTldDay day)
        {
            RecoveryIndication?.Invoke(day.BUSDay, day.TLDDay, day.REDDay, day.Count, 0);
        }
    }

    /// <summary>The business days held, the latest first.</summary>
    public class PARTldDays : TLDSERVLib.PARTldDays
    {
        private readonly List<PARTldDay> _days = (Directory.Exists(PARTld.DayFolder) ? Directory.GetFiles(PARTld.DayFolder) : new string[0])
            .Select(file => new { file, name = Path.GetFileNameWithoutExtension(file) })
            .Where(f => f.name.Length == 8 && f.name.All(char.IsDigit))
            .OrderByDescending(f => f.name)
            .Select(f => new PARTldDay(f.file, DateTime.ParseExact(f.name, "yyyyMMdd", CultureInfo.InvariantCulture)))
            .ToList();

        public int Count => _days.Count;
        public TLDSERVLib.PARTldDay this[int Index] => _days[Index];
        public IEnumerator GetEnumerator() => _days.GetEnumerator();
    }

    public class PARTldDay : TLDSERVLib.PARTldDay
    {
        private readonly List<string> _packets;

        internal PARTldDay(string file, DateTime busDay)
        {
            BUSDay = busDay;
            TLDDay = REDDay = int.Parse(busDay.ToString("yyyyMMdd"));
            _packets = File.ReadAllLines(file).Where(line => line.Trim().Length > 0).ToList();
        }

        public DateTime BUSDay { get; }
        public int TLDDay { get; }
        public int REDDay { get; }
        public int Status => 0;
        public PAR_CAP_TYPE FilterType { get; set; }
        public PAR_SORT_TYPE DataOrder { get; set; }
        public int Count => _packets.Count;
        public TLDSERVLib.PARTldDayDataItem this[int Index] => new DataItem(Index + 1, _packets[Index]);
        public IEnumerator GetEnumerator() => _packets.Select((data, i) => new DataItem(i + 1, data)).GetEnumerator();

        public void StartRecovery()
        {
            PARTld[] servers;
            lock (PARTld.Capturing)
                servers = PARTld.Capturing.ToArray();
            System.Threading.ThreadPool.QueueUserWorkItem(state =>
            {
                foreach (PARTld server in servers)
                    server.Recovered(this);
            });
        }

        private class DataItem : TLDSERVLib.PARTldDayDataItem
        {
            public DataItem(int seqNum, string data)
            {
                SeqNum = seqNum;
                Data = data;
            }

            public int SeqNum { get; }
            public string Data { get; }
        }
    }
}
