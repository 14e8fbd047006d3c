using System;

namespace Brinofen.BusinessObjects.LiveLink.Custom
{
    /// <summary>
    /// A user's fingerprint waiting in tbExtendedPOSData (as JSON) to be sent to the server.
    /// </summary>
    [Serializable]
    public class UserFingerprint
    {
        public long EntityId { get; set; }
        public long UserId { get; set; }
        public string Fingerprint { get; set; }
    }
}
