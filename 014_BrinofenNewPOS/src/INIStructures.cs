/*
 * Defines the INIConfiguration block, which carries a section, variable and value, each marshalled
 * as a 100-character inline string, plus a ResponseCode that INIResponseCode names.
 */
using System.Runtime.InteropServices;

namespace Brinofen.NewPOS
{
    enum INIResponseCode
    {
        RETRIEVED_CONFIGURATION = 1,
        NOT_SET = 0
    }

    struct INIConfiguration
    {
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 100)]
        internal string Section;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 100)]
        internal string Variable;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 100)]
        internal string Value;
        internal int ResponseCode;
    }
}
