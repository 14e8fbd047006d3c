/*
 * Defines two enumerations. XmlSerializer reads and writes their members by the text in each
 * XmlEnum attribute, not by the number, so an XML value that matches no listed text makes
 * deserialization fail.
 */
using System;
using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.DORLEZA
{
	[Serializable]
	public enum ScreenCommandType
	{
		/// <summary>
		/// Each XmlEnum string matches its member name. XML already written can still be read after
		/// a member is renamed only if this string is kept as it is.
		/// </summary>
		[XmlEnum("Show")]
		Show = 0,
		[XmlEnum("Hide")]
		Hide = 1,
		[XmlEnum("Create")]
		Create = 2,
		[XmlEnum("Attach")]
		Attach = 3,
		[XmlEnum("Detach")]
		Detach = 4,
		[XmlEnum("Clear")]
		Clear = 5,
		[XmlEnum("Update")]
		Update = 6,
		[XmlEnum("Validate")]
		Validate = 7,
		[XmlEnum("PrintScreen")]
		PrintScreen = 8,
		[XmlEnum("PrintGroup")]
		PrintGroup = 9,
		[XmlEnum("UpdateDateTime")]
		UpdateDateTime = 10,
		[XmlEnum("UpdateTime")]
		UpdateTime = 11,
		[XmlEnum("StopPrinting")]
		StopPrinting = 12,
        [XmlEnum("UpdatePort")]
        UpdatePort = 13,
        [XmlEnum("ShowCellGroup")]
        ShowCellGroup = 14,
        [XmlEnum("HideCellGroup")]
        HideCellGroup = 15,
	}

    /// <summary>
    /// The numbers are explicit, so each member's int value stays fixed even if members are
    /// reordered.
    /// </summary>
    [Serializable]
    public enum CommandStatus
    {
        [XmlEnum("Success")]
        Success = 0,
        [XmlEnum("SuccessWithConditions")]
        SuccessWithConditions = 1,
        [XmlEnum("Failure")]
        Failure = 2,
        [XmlEnum("Unknown")]
        Unknown = 3,
        [XmlEnum("SuccessWithOperatorMessage")]
        SuccessWithOperatorMessage = 4,
    }
}
