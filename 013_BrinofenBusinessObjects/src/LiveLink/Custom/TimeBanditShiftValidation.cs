using System;

namespace Brinofen.BusinessObjects.LiveLink.Custom
{
    /// <summary>
    /// A time punch that the clock (032) asks the LiveLink hub (056) to validate with the server.
    /// </summary>
    [Serializable]
    public class TimeBanditShiftValidation
    {
        public Users User { get; set; }
        public string SessionKey { get; set; }
        public string UniqueId { get; set; }
        public int PunchType { get; set; }
        public DateTime ClockTime { get; set; }
        public int JobId { get; set; }
        public int BreakLength { get; set; }
        public DateTime LabourDay { get; set; }
    }
}
