/*
 * Declares two enums whose members each carry an EnumClassName attribute: message classes tagged
 * with GUID strings, and POS command data types tagged with bracketed text.
 */
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.DORLEZA
{
    public enum DorlezaProducerMessageClass
    {
        [EnumClassName("7799A985-CC3A-4E8B-90C6-10F4D56A6F5B")] RDSDisplayMessageOrUpdate,
        [EnumClassName("2C9D34FD-9E00-4F6C-9894-3648EAF4C3DE")] POSControlCommandMessage,
        [EnumClassName("FFAACCEE-5566-7788-1234-56789ABCDEF0")] DMCServiceInternalMessage,
        [EnumClassName("CD8F8CC3-65EB-4AC8-949D-C069B7C0424E")] TestPOSControl,
        [EnumClassName("11111111-1111-1111-1111-111111111111")] TestMessage
    };

    public enum POSCommandDataType
    {
        /// <summary>
        /// Values start at 1, so a default zero matches no member.
        /// </summary>
        [EnumClassName("[MXEMPLOYEEDATA]")] EmployeeData = 1,
        [EnumClassName("[MXRDSDISPLAY]")] RDSDisplay = 2
    };
}
