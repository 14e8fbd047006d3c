/*
 * Defines the fixed-layout CMUData block and the named CMUResponseCode values used in CMU
 * exchanges. The ByValTStr string fields are marshalled inline as character arrays of SizeConst
 * length, so longer text is cut to fit, and ResponseCode is marshalled as an unsigned 32-bit
 * integer.
 */
using System.Runtime.InteropServices;

namespace Brinofen.NewPOS
{
    enum CMUResponseCode
    {
        OK_PASSWORDACKNOWLEDGED = 0x8F8F8F,
        OK_DOWNLOADSUCCESS = 0x8FF9F0,
        OK_CMUCOMMANDSUCCESS = 0x8FF9F1,
        OK_REQUESTEDDATASENT = 0x8FF9F2,
        OK_ACTIONSTARTED = 0x8FF9F3,
        ERROR_PASSWORDNOTVALID = 0x3F3F3F,
        ERROR_COMMANDCODENOTRECOGNIZED = 0x3FF0F1,
        ERROR_REQUESTEDDATANOTFOUND = 0x3FF0F2,
        ERROR_DOWNLOADERROR = 0x3FF0F3,
        ERROR_CANNOTPROCESSREQUEST = 0x3FF0F4,
    }

    struct CMUData
    {
        internal int ReportID;
        internal int RegisterID;
        internal int RegisterType;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 2)]
        internal string Operation;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 10)]
        internal string QueryDate;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 100)]
        internal string ExportFileName;
        internal int TableVersion;
        [MarshalAs(UnmanagedType.U4)]
        internal int ResponseCode;
    }
}
