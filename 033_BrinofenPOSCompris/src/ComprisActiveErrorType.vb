' Error categories that, together with a message type, pick a dialog. Each XmlEnum name equals its
' member name, so the XML text matches the identifier.
Imports System.Xml.Serialization

<Serializable()> _
Public Enum ComprisActiveErrorType
	<XmlEnumAttribute("Generic")> Generic = 0
	<XmlEnumAttribute("Exception")> [Exception] = 1
	<XmlEnumAttribute("NoResponse")> NoResponse = 2
	<XmlEnumAttribute("NoResult")> NoResult = 3
	<XmlEnumAttribute("TerminalFailure")> TerminalFailure = 4
	<XmlEnumAttribute("DayAlreadyOpen")> DayAlreadyOpen = 5
	<XmlEnumAttribute("TerminalsOffline")> TerminalsOffline = 6
	<XmlEnumAttribute("OrdersOpen")> OrdersOpen = 7
End Enum
