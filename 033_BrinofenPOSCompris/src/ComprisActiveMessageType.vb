' Two message sets, written in XML as the lowercase names sod and eod.
Imports System.Xml.Serialization

<Serializable()> _
Public Enum ComprisActiveMessageType
	<XmlEnumAttribute("sod")> sod = 0
	<XmlEnumAttribute("eod")> eod = 1
End Enum
