using System;
using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.DORLEZA
{
    /// <summary>
    /// Holds shared constants; a struct with only const members is never instantiated for its
    /// values.
    /// </summary>
    public struct Declarations
    {
        /// <summary>
        /// Fixed identifier for the schema; any change makes it differ from what earlier readers
        /// expect.
        /// </summary>
        public const string SchemaVersion = "873b69ef-8e07-462b-92ed-9a3c36063368";
    }

    // The following attribute is to prevent Resharper from generating a warning stating that the enum is never used
    // ReSharper disable once UnusedMember.Global

    [Serializable]
    public enum CommandType
    {
        /// <summary>
        /// The XmlEnum names match the member names, so renaming a member changes its serialized
        /// text unless the attribute keeps the old name.
        /// </summary>
        [XmlEnum(Name = "InitialSOD")] InitialSOD,
        [XmlEnum(Name = "SOD")] SOD,
        [XmlEnum(Name = "VerifyEODPreconditions")] VerifyEODPreconditions,
        [XmlEnum(Name = "EOD")] EOD,
        [XmlEnum(Name = "EODFinal")] EODFinal,
        [XmlEnum(Name = "Bank")] Bank,
        [XmlEnum(Name = "Settle")] Settle,
        [XmlEnum(Name = "TimeIn")] TimeIn,
        [XmlEnum(Name = "TimeOut")] TimeOut,
        [XmlEnum(Name = "VerifyCurrent")] VerifyCurrent,
        [XmlEnum(Name = "InitialEmployeeUpdate")] InitialEmployeeUpdate,
        [XmlEnum(Name = "EmployeeUpdate")] EmployeeUpdate,
        [XmlEnum(Name = "RestorePOSWithBinaries")] RestorePOSWithBinaries,
        [XmlEnum(Name = "ReprocessSales")] ReprocessSales,
        [XmlEnum(Name = "RestoreEFT")] RestoreEFT,
        [XmlEnum(Name = "ListOperatorStatus")] ListOperatorStatus,
        [XmlEnum(Name = "ReportTerminalSales")] ReportTerminalSales,
        [XmlEnum(Name = "RestoreMS2")] RestoreMS2,
        [XmlEnum(Name = "RDSTemplate")] RDSTemplate,
        [XmlEnum(Name = "RDSTicker")] RDSTicker,
        [XmlEnum(Name = "Abort")] Abort
    };
    [Serializable]
    public enum MxCommandType
    {
        // Note: The order of the elements in the enumeration is important

        // The following actions are performed by the Media Transformer
        [XmlEnum(Name = "DayOpen")] DayOpen,
        /// <summary>
        /// Members take implicit values from zero in declaration order, so inserting or reordering
        /// changes the numeric value of every later member.
        /// </summary>
        [XmlEnum(Name = "DayClose")] DayClose,
        [XmlEnum(Name = "EmployeeUpdate")] EmployeeUpdate,

        /// <summary>
        /// This command is used to ensure that all terminals at a site check
        /// for a login status with the MXBO DORLEZA web services, whether or not
        /// they actually have employees to send.
        /// </summary>
        [XmlEnum(Name = "InitialEmployeeUpdate")] InitialEmployeeUpdate,

        // The following actions are performed directly by the POS server software
        [XmlEnum(Name = "CashierOpen")] CashierOpen,         // subsumed by DayOpen
        [XmlEnum(Name = "CashierClose")] CashierClose,       // should not occur
        [XmlEnum(Name = "TimePunchIn")] TimePunchIn,         // should not occur, as it doesn't require POS interaction
        [XmlEnum(Name = "TimePunchOut")] TimePunchOut,       // should not occur, as it doesn't require POS interaction
        [XmlEnum(Name = "VerifyDayClose")] VerifyDayClose,   // should not occur
        [XmlEnum(Name = "DayCloseFinal")] DayCloseFinal      // should not occur
    };

    /// <summary>
    /// Unknown is declared last, so it is not the default zero value; an unset field reads as
    /// Online.
    /// </summary>
    [Serializable]
    public enum MxCommandSource
    {
        [XmlEnum(Name = "Online")] Online,
        [XmlEnum(Name = "Offline")] Offline,
        [XmlEnum(Name = "Unknown")] Unknown
    };

    /// <summary>
    /// Negative values keep these apart from the zero-based values of MxCommandType when both are
    /// held in one integer.
    /// </summary>
    public enum LocalCommand
    {
        /// <summary>
        /// Matches MxCommandType.DayOpen by name only; numerically it is -1, not 0.
        /// </summary>
        DayOpen = -1,
        DayClose = -2,
        EmployeeUpdate = -3
    };

    /// <summary>
    /// HaltOnStepFailure is zero, so an unset value halts on the first failed step.
    /// </summary>
    [Serializable]
    public enum MxResultActionType
    {
        [XmlEnum(Name = "HaltOnStepFailure")] HaltOnStepFailure,
        [XmlEnum(Name = "ContinueOnStepFailure")] ContinueOnStepFailure
    }

    /// <summary>
    /// State of one command step, kept as a number in Command.MxStatus.
    /// </summary>
    public enum MxCommandStatus
    {
        Processing,
        Processed,
        Failed
    }

    [Serializable]
    public enum MxParameterType
    {
        [XmlEnum(Name = "InitialSOD")] InitialSOD,
        [XmlEnum(Name = "BusinessDate")] BusinessDate,

        [XmlEnum(Name = "OperatorName")] OperatorName,
        [XmlEnum(Name = "OperatorID")] OperatorID,
        [XmlEnum(Name = "OperatorSSN")] OperatorSSN,
        [XmlEnum(Name = "JobID")] JobID,

        [XmlEnum(Name = "PunchTime")] PunchTime
    }
}
