namespace TLDSERVLib {
    /// <summary>
    /// There is no COM to create the coclasses above, so `new PARTld()` and `new PARTldDays()` create these
    /// instead: each hands every call on to the TLD server's own class of the same name (TLDServ.PARTld,
    /// TLDServ.PARTldDays in the TLDServ assembly beside the program, as the server's ProgIds name them).
    /// </summary>
    public class PARTldServer : PARTld {
        private readonly PARTld _server = (PARTld)System.Activator.CreateInstance(System.Type.GetType("TLDServ.PARTld, TLDServ", true));
        public void StartCapture(PAR_CAP_TYPE CaptureType) { _server.StartCapture(CaptureType); }
        public void EndCapture() { _server.EndCapture(); }
        public void InjectMessage(int MessageType, int MessageParam, System.DateTime Date, string String) { _server.InjectMessage(MessageType, MessageParam, Date, String); }
        public int Status { get { return _server.Status; } }
        public string Version { get { return _server.Version; } }
        public int UpTime { get { return _server.UpTime; } }
        public int TimeToLive { get { return _server.TimeToLive; } set { _server.TimeToLive = value; } }
        public int POSOpened { get { return _server.POSOpened; } }
        public int LogLevel { get { return _server.LogLevel; } set { _server.LogLevel = value; } }
        public bool AutoRecoverAtClose { get { return _server.AutoRecoverAtClose; } set { _server.AutoRecoverAtClose = value; } }
        public int AutoRecoveryDelay { get { return _server.AutoRecoveryDelay; } set { _server.AutoRecoveryDelay = value; } }
        public event _IPARTldEvents_DataEventEventHandler DataEvent { add { _server.DataEvent += value; } remove { _server.DataEvent -= value; } }
        public event _IPARTldEvents_ErrorEventEventHandler ErrorEvent { add { _server.ErrorEvent += value; } remove { _server.ErrorEvent -= value; } }
        public event _IPARTldEvents_RecoveryIndicationEventHandler RecoveryIndication { add { _server.RecoveryIndication += value; } remove { _server.RecoveryIndication -= value; } }
    }

    public class PARTldDaysServer : PARTldDays {
        private readonly PARTldDays _server = (PARTldDays)System.Activator.CreateInstance(System.Type.GetType("TLDServ.PARTldDays, TLDServ", true));
        public int Count { get { return _server.Count; } }
        public PARTldDay this[int Index] { get { return _server[Index]; } }
        public System.Collections.IEnumerator GetEnumerator() { return _server.GetEnumerator(); }
    }
}
