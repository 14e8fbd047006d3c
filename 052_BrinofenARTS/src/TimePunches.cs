namespace Brinofen.ARTS
{
    using System;
    using System.Xml.Serialization;

    // The time and attendance export read by ARTSTimeAndAttendanceXML: only what it uses.

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    [XmlRoot("TimePunches", Namespace = "http://www.nrf-arts.org/IXRetail/namespace/", IsNullable = false)]
    public class TimePunches
    {
        /// <remarks/>
        public string OutletID { get; set; }

        /// <remarks/>
        [XmlElement("Worker")]
        public WorkerType[] Worker { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class WorkerType
    {
        /// <remarks/>
        public WorkerTypeWorkerIdentification WorkerIdentification { get; set; }

        /// <remarks/>
        [XmlElement("TimePunch")]
        public WorkerTypeTimePunch[] TimePunch { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class WorkerTypeWorkerIdentification
    {
        /// <remarks/>
        public string WorkerID { get; set; }

        /// <remarks/>
        public NameCommonData Name { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class WorkerTypeTimePunch
    {
        /// <remarks/>
        public DateTime PunchDateTime { get; set; }

        /// <remarks/>
        public ReasonCodeCommonData ReasonCode { get; set; }
    }
}
