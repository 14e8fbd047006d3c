/*
 * Names the kinds of message a consumer can register for and attaches a GUID string to each
 * through the EnumClassName attribute. The numbers 0 to 8 are distinct, but the GUID strings do
 * not have to be.
 */
using RENVATEC.Utilities;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    /// <summary>
    /// Each member's EnumClassName is read by EnumUtils GetClassName in DorlezaConsumerServer
    /// Start and used as the message class GUID.
    /// </summary>
    public enum DorlezaConsumerMessageClass
    {
        [EnumClassName("55EBE47C-A1C5-4B05-8341-BAC7B386861F")]
        RDSDisplayResponseMessage = 0,
        [EnumClassName("CD8F8CC3-65EB-4AC8-949D-C069B7C0424E")]
        POSControlResponseMessage = 1,
        [EnumClassName("8169479D-09DA-4E85-8EED-B6D82D89D8F4")]
        POSLogMessage = 2,
        [EnumClassName("F5EAD673-6731-481E-B81C-4099148CA9FF")]
        SalesMessage = 3,
        [EnumClassName("33CF5EFB-1A78-4178-BAA8-6D892259E526")]
        SalesEventMessage = 4,
        [EnumClassName("73BFABB3-D245-4179-B0BE-AB5D06B51F0B")]
        SalesStatisticMessage = 5,
        [EnumClassName("11111111-1111-1111-1111-111111111111")]
        TestMessage = 6,

        /// <summary>
        /// This has the same GUID string as POSLogMessage, so registering with either member gives
        /// the same message class ID.
        /// </summary>
        [EnumClassName("8169479D-09DA-4E85-8EED-B6D82D89D8F4")]
        QSRSOS = 7,
        [EnumClassName("7A43CD31-9AEB-4FB0-A163-98AEFC22E343")]
        HMESOS = 8
    }
}
