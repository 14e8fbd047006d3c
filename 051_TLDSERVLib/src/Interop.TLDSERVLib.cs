/*
 * Declares the managed view of a COM capture server: interfaces and classes whose extern members
 * forward each call to the server by the DispIds and member order shown, enums for capture types,
 * error codes, sort orders and state bits, and the event plumbing. A PARTld object starts and ends
 * capture, takes injected messages and raises DataEvent, ErrorEvent and RecoveryIndication, whose
 * shapes come from _IPARTldEvents. PARTldDays is a counted, indexable collection of PARTldDay
 * objects, and each PARTldDay is in turn a counted, indexable collection of PARTldDayDataItem
 * records with a StartRecovery call. _IPARTldEvents_SinkHelper takes the server's event callbacks
 * and hands each one to the delegate held in its matching field.
 */
namespace TLDSERVLib {
    /// <summary>
    /// ClassInterfaceType value 0 is None: no class interface is exposed, so COM callers reach this
    /// sink only through _IPARTldEvents, whose three callbacks it implements with the same delegate
    /// types the .NET events use.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute((System.Runtime.InteropServices.ClassInterfaceType)0)]
    public sealed class _IPARTldEvents_SinkHelper : _IPARTldEvents {
        /// <summary>
        /// One field per callback; each stays null until code assigns a handler, and a null field
        /// turns the matching callback into a no-op.
        /// </summary>
        public _IPARTldEvents_RecoveryIndicationEventHandler m_RecoveryIndicationDelegate;
        public _IPARTldEvents_ErrorEventEventHandler m_ErrorEventDelegate;
        public _IPARTldEvents_DataEventEventHandler m_DataEventDelegate;
        /// <summary>
        /// Zero on construction; nothing else in this class reads or changes it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Forwards the five values exactly as received; when m_RecoveryIndicationDelegate is null
        /// the call is dropped without any error.
        /// </summary>
        public void RecoveryIndication(System.DateTime BusDate, int TLDDay, int REDDay, int RecordsRecovered, int Status) {
            if (m_RecoveryIndicationDelegate != null) {
                m_RecoveryIndicationDelegate.Invoke(BusDate, TLDDay, REDDay, RecordsRecovered, Status);
                return;
            }
        }
        /// <summary>
        /// ErrorData is the server's VARIANT payload as an object and is passed on without being
        /// inspected or converted.
        /// </summary>
        public void ErrorEvent(PAR_ERR_CODE ErrorCode, object ErrorData, string ErrorText) {
            if (m_ErrorEventDelegate != null) {
                m_ErrorEventDelegate.Invoke(ErrorCode, ErrorData, ErrorText);
                return;
            }
        }
        /// <summary>
        /// DataType is a PAR_CAP_TYPE value; the helper does not filter on it, so every data
        /// callback reaches the delegate whatever stream it names.
        /// </summary>
        public void DataEvent(int SequenceNumber, int Unit, PAR_CAP_TYPE DataType, string Data) {
            if (m_DataEventDelegate != null) {
                m_DataEventDelegate.Invoke(SequenceNumber, Unit, DataType, Data);
                return;
            }
        }
        /// <summary>
        /// Internal, so only code in this assembly can create a sink; it starts with no handlers
        /// and a zero cookie, which these assignments restate over the field defaults.
        /// </summary>
        internal _IPARTldEvents_SinkHelper() {
            m_dwCookie = 0;
            m_RecoveryIndicationDelegate = null;
            m_ErrorEventDelegate = null;
            m_DataEventDelegate = null;
        }
    }
    /// <summary>
    /// Declared without InterfaceTypeAttribute, so it is treated as dual and calls go through its
    /// vtable: members must stay in this declaration order and keep these DispIds, or a call lands
    /// on a different server method.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)4160)]
    [System.Runtime.InteropServices.GuidAttribute("0D3E8CA3-EB15-47DC-8295-2E2FEC20B211")]
    public interface IPARTld {
        /// <summary>
        /// The PAR_CAP_TYPE values are single bits that can be OR-ed; for example PAR_CAP_TLD |
        /// PAR_CAP_RED gives 1 | 8 = 9.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void StartCapture([System.Runtime.InteropServices.ComAliasNameAttribute("TLDSERVLib.PAR_CAP_TYPE")] PAR_CAP_TYPE CaptureType);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void EndCapture();
        /// <summary>
        /// Every argument is marshaled in only; Date crosses as a COM DATE and String as a BSTR, so
        /// a null string is sent as a null BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        void InjectMessage([System.Runtime.InteropServices.In()]
        int MessageType, [System.Runtime.InteropServices.In()]
        int MessageParam, [System.Runtime.InteropServices.In()]
        System.DateTime Date, [System.Runtime.InteropServices.In()]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string String);
        /// <summary>
        /// Read-only properties have only a getter; TimeToLive, LogLevel, AutoRecoverAtClose and
        /// AutoRecoveryDelay use one DispId for both getter and setter, as COM property get/put
        /// pairs do.
        /// </summary>
        int Status { [System.Runtime.InteropServices.DispIdAttribute(3)] get; }
        string Version { [System.Runtime.InteropServices.DispIdAttribute(4)] get; }
        int UpTime { [System.Runtime.InteropServices.DispIdAttribute(5)] get; }
        int TimeToLive { [System.Runtime.InteropServices.DispIdAttribute(6)] get; [System.Runtime.InteropServices.DispIdAttribute(6)] set; }
        int POSOpened { [System.Runtime.InteropServices.DispIdAttribute(7)] get; }
        int LogLevel { [System.Runtime.InteropServices.DispIdAttribute(9)] get; [System.Runtime.InteropServices.DispIdAttribute(9)] set; }
        bool AutoRecoverAtClose { [System.Runtime.InteropServices.DispIdAttribute(10)] get; [System.Runtime.InteropServices.DispIdAttribute(10)] set; }
        int AutoRecoveryDelay { [System.Runtime.InteropServices.DispIdAttribute(11)] get; [System.Runtime.InteropServices.DispIdAttribute(11)] set; }
    }
    /// <summary>
    /// IEnumerable is met by GetEnumerator below, so foreach over a day uses the server's own
    /// enumerator.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("5FA6E61F-C51A-4968-945E-1FD64A20534D")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)4160)]
    public interface IPARTldDay : System.Collections.IEnumerable {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        void StartRecovery();
        System.DateTime BUSDay { [System.Runtime.InteropServices.DispIdAttribute(1)] get; }
        int TLDDay { [System.Runtime.InteropServices.DispIdAttribute(2)] get; }
        int REDDay { [System.Runtime.InteropServices.DispIdAttribute(3)] get; }
        int Status { [System.Runtime.InteropServices.DispIdAttribute(4)] get; }
        PAR_CAP_TYPE FilterType { [System.Runtime.InteropServices.DispIdAttribute(5)] get; [System.Runtime.InteropServices.DispIdAttribute(5)] set; }
        PAR_SORT_TYPE DataOrder { [System.Runtime.InteropServices.DispIdAttribute(6)] get; [System.Runtime.InteropServices.DispIdAttribute(6)] set; }
        int Count { [System.Runtime.InteropServices.DispIdAttribute(7)] get; }
        /// <summary>
        /// DispId 0 is the default member, so this indexer is what a late-bound caller reaches with
        /// day(i); the index base is left to the server.
        /// </summary>
        PARTldDayDataItem this[int Index] { [System.Runtime.InteropServices.DispIdAttribute(0)] get; }
        /// <summary>
        /// DispId -4 is the standard new-enum id; the custom marshaler wraps the server's
        /// IEnumVARIANT as a .NET IEnumerator, which is what lets foreach work.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomM" +
            "arshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
    /// <summary>
    /// Same collection pattern as IPARTldDay: a Count, a default indexer that returns PARTldDay,
    /// and a new-enum enumerator.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)4160)]
    [System.Runtime.InteropServices.GuidAttribute("AACDEC3F-8791-4456-BA73-899F5ECCD20A")]
    public interface IPARTldDays : System.Collections.IEnumerable {
        int Count { [System.Runtime.InteropServices.DispIdAttribute(1)] get; }
        PARTldDay this[int Index] { [System.Runtime.InteropServices.DispIdAttribute(0)] get; }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomM" +
            "arshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
    /// <summary>
    /// ComSourceInterfaces names the outgoing interface as a type name followed by two null
    /// characters, the null-separated list form; this ties the three extern events below to
    /// _IPARTldEvents on the server.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ClassInterfaceAttribute((short)0)]
    [System.Runtime.InteropServices.GuidAttribute("D06E2CBE-62DF-4006-88B5-9854D624009E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)2)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("TLDSERVLib._IPARTldEvents\0\0")]
    public class PARTldClass : IPARTld, PARTld, _IPARTldEvents_Event {
        /// <summary>
        /// Each extern member keeps the DispId it has in IPARTld, so a call through the class or
        /// through the interface reaches the same server method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern void StartCapture([System.Runtime.InteropServices.ComAliasNameAttribute("TLDSERVLib.PAR_CAP_TYPE")]
        PAR_CAP_TYPE CaptureType);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual extern void EndCapture();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual extern void InjectMessage([System.Runtime.InteropServices.In()]
        int MessageType, [System.Runtime.InteropServices.In()]
        int MessageParam, [System.Runtime.InteropServices.In()]
        System.DateTime Date, [System.Runtime.InteropServices.In()]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string String);
        public virtual extern int Status { [System.Runtime.InteropServices.DispIdAttribute(3)] get; }
        public virtual extern string Version { [System.Runtime.InteropServices.DispIdAttribute(4)] get; }
        public virtual extern int UpTime { [System.Runtime.InteropServices.DispIdAttribute(5)] get; }
        public virtual extern int TimeToLive { [System.Runtime.InteropServices.DispIdAttribute(6)] get; [System.Runtime.InteropServices.DispIdAttribute(6)] set; }
        public virtual extern int POSOpened { [System.Runtime.InteropServices.DispIdAttribute(7)] get; }
        public virtual extern int LogLevel { [System.Runtime.InteropServices.DispIdAttribute(9)] get; [System.Runtime.InteropServices.DispIdAttribute(9)] set; }
        public virtual extern bool AutoRecoverAtClose { [System.Runtime.InteropServices.DispIdAttribute(10)] get; [System.Runtime.InteropServices.DispIdAttribute(10)] set; }
        public virtual extern int AutoRecoveryDelay { [System.Runtime.InteropServices.DispIdAttribute(11)] get; [System.Runtime.InteropServices.DispIdAttribute(11)] set; }
        /// <summary>
        /// Extern events: adding or removing a handler goes through the runtime's COM event
        /// support, which connects to the server's _IPARTldEvents source.
        /// </summary>
        public virtual extern event _IPARTldEvents_DataEventEventHandler DataEvent;
        public virtual extern event _IPARTldEvents_ErrorEventEventHandler ErrorEvent;
        public virtual extern event _IPARTldEvents_RecoveryIndicationEventHandler RecoveryIndication;
    }
    /// <summary>
    /// Runtime class for the days collection; its members repeat IPARTldDays with the same DispIds.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("FD03E5F0-9DEA-4D30-A0D5-3FE3705D2DCD")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)2)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute((short)0)]
    public class PARTldDaysClass : IPARTldDays, PARTldDays, System.Collections.IEnumerable {
        public virtual extern int Count { [System.Runtime.InteropServices.DispIdAttribute(1)] get; }
        public virtual extern PARTldDay this[int Index] { [System.Runtime.InteropServices.DispIdAttribute(0)] get; }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomM" +
            "arshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    /// <summary>
    /// Runtime class for one day; its members repeat IPARTldDay with the same DispIds, including
    /// StartRecovery at DispId 8.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("7B7669CB-1EB4-472B-908F-865B132B60C2")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)2)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute((short)0)]
    public class PARTldDayClass : IPARTldDay, PARTldDay, System.Collections.IEnumerable {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern void StartRecovery();
        public virtual extern System.DateTime BUSDay { [System.Runtime.InteropServices.DispIdAttribute(1)] get; }
        public virtual extern int TLDDay { [System.Runtime.InteropServices.DispIdAttribute(2)] get; }
        public virtual extern int REDDay { [System.Runtime.InteropServices.DispIdAttribute(3)] get; }
        public virtual extern int Status { [System.Runtime.InteropServices.DispIdAttribute(4)] get; }
        public virtual extern PAR_CAP_TYPE FilterType { [System.Runtime.InteropServices.DispIdAttribute(5)] get; [System.Runtime.InteropServices.DispIdAttribute(5)] set; }
        public virtual extern PAR_SORT_TYPE DataOrder { [System.Runtime.InteropServices.DispIdAttribute(6)] get; [System.Runtime.InteropServices.DispIdAttribute(6)] set; }
        public virtual extern int Count { [System.Runtime.InteropServices.DispIdAttribute(7)] get; }
        public virtual extern PARTldDayDataItem this[int Index] { [System.Runtime.InteropServices.DispIdAttribute(0)] get; }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomM" +
            "arshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    /// <summary>
    /// Values 1, 2, 4 and 8 are single bits and PAR_CAP_ALL (-1) has every bit set, so any mask
    /// ANDed with it is unchanged, e.g. 9 &amp; -1 = 9. PAR_DATA and CAP_NONE reuse 1 and 0, so
    /// they compare equal to PAR_CAP_TLD and PAR_CAP_NONE, and ToString on such a value may return
    /// either name.
    /// </summary>
    public enum PAR_CAP_TYPE : int {
        PAR_CAP_NONE = 0,
        PAR_CAP_TLD = 1,
        PAR_CAP_PRM = 2,
        PAR_CAP_SAL = 4,
        PAR_CAP_RED = 8,
        PAR_CAP_ALL = -1,
        /// <summary>
        /// The transaction log data stream (the TLD bit) under the name the importer uses.
        /// </summary>
        PAR_DATA = 1,
        /// <summary>
        /// PAR_CAP_NONE under the name the day importer uses.
        /// </summary>
        CAP_NONE = 0,
    }
    /// <summary>
    /// Values 1 to 6 carry ERR names and 7 to 10 INFO names; both kinds arrive through the same
    /// ErrorEvent callback, so a handler that treats every code as a failure also reacts to the
    /// INFO ones.
    /// </summary>
    public enum PAR_ERR_CODE : int {
        PAR_ERR_FRAGMENT = 1,
        PAR_ERR_LOST_PKTS = 2,
        PAR_ERR_MEMORY = 3,
        PAR_ERR_DISCARDS = 4,
        PAR_ERR_NETWORK = 5,
        PAR_ERR_CONNECTION = 6,
        PAR_INFO_NEW_TLD_DAY = 7,
        PAR_INFO_NEW_RED_DAY = 8,
        PAR_INFO_NEW_BUS_DAY = 9,
        PAR_INFO_POS_CLOSED = 10,
    }
    /// <summary>
    /// PAR_SORT_UP and PSTNORMAL are aliases of PAR_SORT_SEQ (0); only PAR_SORT_TIME has a distinct
    /// value.
    /// </summary>
    public enum PAR_SORT_TYPE : int {
        PAR_SORT_SEQ = 0,
        PAR_SORT_TIME = 1,
        /// <summary>
        /// Ascending sequence order (PAR_SORT_SEQ) under the names the importers use.
        /// </summary>
        PAR_SORT_UP = 0,
        PSTNORMAL = 0,
    }
    /// <summary>
    /// Single bits grouped by masks: SEQ_MASK 15 = 1|2|4|8, EOD_MASK 112 = 16|32|64, SOD_MASK 896 =
    /// 128|256|512, and ALL_MASK 4095 covers bits 0 to 11. For example 145 = 1 + 16 + 128 holds
    /// TLD_SEQ, TLD_EOD and TLD_SOD, and 145 &amp; EOD_MASK = 16.
    /// </summary>
    public enum PAR_TLD_STATE : int {
        PAR_ST_TLD_SEQ = 1,
        PAR_ST_RED_SEQ = 2,
        PAR_ST_PRM_SEQ = 4,
        PAR_ST_SAL_SEQ = 8,
        PAR_ST_SEQ_MASK = 15,
        PAR_ST_TLD_EOD = 16,
        PAR_ST_RED_EOD = 32,
        PAR_ST_SAL_EOD = 64,
        PAR_ST_EOD_MASK = 112,
        PAR_ST_TLD_SOD = 128,
        PAR_ST_RED_SOD = 256,
        PAR_ST_PRM_SOD = 512,
        PAR_ST_SOD_MASK = 896,
        /// <summary>
        /// NO_DATA and BAD_DATA lie outside the three group masks and inside only ALL_MASK, so test
        /// them directly rather than through a group mask.
        /// </summary>
        PAR_ST_NO_DATA = 1024,
        PAR_ST_BAD_DATA = 2048,
        PAR_ST_ALL_MASK = 4095,
    }
    /// <summary>
    /// The coclass interfaces: `new PARTld()` creates the coclass named in CoClass.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("0D3E8CA3-EB15-47DC-8295-2E2FEC20B211")]
    [System.Runtime.InteropServices.CoClassAttribute(typeof(PARTldServer))]
    public interface PARTld : IPARTld, _IPARTldEvents_Event {
    }
    /// <summary>
    /// Shares the GUID of IPARTldDays, so asking the server for this interface returns that same
    /// interface.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("AACDEC3F-8791-4456-BA73-899F5ECCD20A")]
    [System.Runtime.InteropServices.CoClassAttribute(typeof(PARTldDaysServer))]
    public interface PARTldDays : IPARTldDays {
    }
    /// <summary>
    /// Its CoClass is PARTldDayClass, declared above, so new PARTldDay() creates that class.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("5FA6E61F-C51A-4968-945E-1FD64A20534D")]
    [System.Runtime.InteropServices.CoClassAttribute(typeof(PARTldDayClass))]
    public interface PARTldDay : IPARTldDay {
    }
    /// <summary>
    /// One recorded packet of a day: its sequence number and its text.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)4160)]
    [System.Runtime.InteropServices.GuidAttribute("3C9A5E4B-6D2F-4B8A-9E71-2F0D8C6B5A14")]
    public interface PARTldDayDataItem {
        /// <summary>
        /// Both members are read-only; Data comes back as a BSTR and becomes a .NET string.
        /// </summary>
        int SeqNum { [System.Runtime.InteropServices.DispIdAttribute(1)] get; }
        string Data { [System.Runtime.InteropServices.DispIdAttribute(2)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] get; }
    }
    /// <summary>
    /// The .NET events of the server's event interface, which WithEvents/Handles attach to.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public interface _IPARTldEvents_Event {
        /// <summary>
        /// Event names match the methods of _IPARTldEvents and use the delegates declared below, so
        /// a handler's parameters line up one to one with the server callback.
        /// </summary>
        event _IPARTldEvents_DataEventEventHandler DataEvent;
        event _IPARTldEvents_ErrorEventEventHandler ErrorEvent;
        event _IPARTldEvents_RecoveryIndicationEventHandler RecoveryIndication;
    }
    /// <summary>
    /// ComInterfaceType value 2 is InterfaceIsIDispatch: the server fires these callbacks by DispId
    /// through IDispatch, so DispIds 1 to 3, not declaration order, tie each callback to its
    /// method.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute((short)2)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)4096)]
    [System.Runtime.InteropServices.GuidAttribute("7BADBF50-0B61-4BA1-B703-C396C8134A0F")]
    public interface _IPARTldEvents {
        /// <summary>
        /// PreserveSig keeps each signature as declared, with no HRESULT-to-exception translation
        /// for these callbacks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void DataEvent(int SequenceNumber, int Unit, [System.Runtime.InteropServices.ComAliasNameAttribute("TLDSERVLib.PAR_CAP_TYPE")]
        PAR_CAP_TYPE DataType, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Data);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void ErrorEvent([System.Runtime.InteropServices.ComAliasNameAttribute("TLDSERVLib.PAR_ERR_CODE")]
        PAR_ERR_CODE ErrorCode, [System.Runtime.InteropServices.In()]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object ErrorData, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ErrorText);
        /// <summary>
        /// BusDate arrives as a COM DATE and is converted to DateTime; the other four arguments are
        /// plain 32-bit integers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void RecoveryIndication([System.Runtime.InteropServices.In()]
        System.DateTime BusDate, int TLDDay, int REDDay, int RecordsRecovered, int Status);
    }
    /// <summary>
    /// The three delegates repeat the callback signatures, marshaling attributes included, so the
    /// sink helper forwards arguments without conversion.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IPARTldEvents_DataEventEventHandler(int SequenceNumber, int Unit, [System.Runtime.InteropServices.ComAliasNameAttribute("TLDSERVLib.PAR_CAP_TYPE")]
    PAR_CAP_TYPE DataType, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
    string Data);
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IPARTldEvents_ErrorEventEventHandler([System.Runtime.InteropServices.ComAliasNameAttribute("TLDSERVLib.PAR_ERR_CODE")]
    PAR_ERR_CODE ErrorCode, [System.Runtime.InteropServices.In()]
    [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
    object ErrorData, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
    string ErrorText);
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IPARTldEvents_RecoveryIndicationEventHandler([System.Runtime.InteropServices.In()]
    System.DateTime BusDate, int TLDDay, int REDDay, int RecordsRecovered, int Status);
    /// <summary>
    /// These four enums hold the same names and values as PAR_SORT_TYPE, PAR_CAP_TYPE, PAR_ERR_CODE
    /// and PAR_TLD_STATE, minus the alias members; they are separate types, so moving a value
    /// between them needs a cast.
    /// </summary>
    public enum __MIDL___MIDL_itf_TLDServ_0000_0001 : int {
        PAR_SORT_SEQ = 0,
        PAR_SORT_TIME = 1,
    }
    public enum __MIDL___MIDL_itf_TLDServ_0000_0002 : int {
        PAR_CAP_NONE = 0,
        PAR_CAP_TLD = 1,
        PAR_CAP_PRM = 2,
        PAR_CAP_SAL = 4,
        PAR_CAP_RED = 8,
        PAR_CAP_ALL = -1,
    }
    public enum __MIDL___MIDL_itf_TLDServ_0000_0003 : int {
        PAR_ERR_FRAGMENT = 1,
        PAR_ERR_LOST_PKTS = 2,
        PAR_ERR_MEMORY = 3,
        PAR_ERR_DISCARDS = 4,
        PAR_ERR_NETWORK = 5,
        PAR_ERR_CONNECTION = 6,
        PAR_INFO_NEW_TLD_DAY = 7,
        PAR_INFO_NEW_RED_DAY = 8,
        PAR_INFO_NEW_BUS_DAY = 9,
        PAR_INFO_POS_CLOSED = 10,
    }
    public enum __MIDL___MIDL_itf_TLDServ_0000_0004 : int {
        PAR_ST_TLD_SEQ = 1,
        PAR_ST_RED_SEQ = 2,
        PAR_ST_PRM_SEQ = 4,
        PAR_ST_SAL_SEQ = 8,
        PAR_ST_SEQ_MASK = 15,
        PAR_ST_TLD_EOD = 16,
        PAR_ST_RED_EOD = 32,
        PAR_ST_SAL_EOD = 64,
        PAR_ST_EOD_MASK = 112,
        PAR_ST_TLD_SOD = 128,
        PAR_ST_RED_SOD = 256,
        PAR_ST_PRM_SOD = 512,
        PAR_ST_SOD_MASK = 896,
        PAR_ST_NO_DATA = 1024,
        PAR_ST_BAD_DATA = 2048,
        PAR_ST_ALL_MASK = 4095,
    }
}
