using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Xml;

namespace Brinofen.Common.MessageNet
{
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(Namespace="http://www.messagenet.com.au/dotnet", ConfigurationName="MessageNet.LodgeSoap")]
    public interface LodgeSoap
    {
    
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeSMSMessage", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        string LodgeSMSMessage(string Username, string Pwd, string PhoneNumber, string PhoneMessage);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeWAPPush", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        string LodgeWAPPush(string Username, string Pwd, string PhoneNumber, string ApplicationName, string URL);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeSMSMessageWithReply", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        string LodgeSMSMessageWithReply(string Username, string Pwd, string PhoneNumber, string PhoneMessage, string ReplyType, string ReplyPath);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeSMSMessageWithReplyXML", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        System.Xml.XmlNode LodgeSMSMessageWithReplyXML(string Username, string Pwd, string PhoneNumber, string PhoneMessage, string ReplyType, string ReplyPath);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/GetMessageStatusXML", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        System.Xml.XmlNode GetMessageStatusXML(string Username, string Pwd, string MsgID);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeRENVATECMessage", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        string LodgeRENVATECMessage(string Username, string Pwd, string PhoneNumber, string RENVATECSubject, string RENVATECMessageText, string FileName, string RENVATECContentBase64);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeMultiRENVATECMessage", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        string LodgeMultiRENVATECMessage(string Username, string Pwd, string PhoneNumber, string RENVATECSubject, string RENVATECMessageText, string FileName, string RENVATECContentBase64, string FileName2, string RENVATECContent2Base64, string FileName3, string RENVATECContent3Base64);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeMultiRENVATECMessageXML", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        System.Xml.XmlNode LodgeMultiRENVATECMessageXML(System.Xml.XmlNode docXML);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeMultiRENVATECMessageXMLMSGID", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        XmlNode LodgeMultiRENVATECMessageXMLMSGID(XmlNode docXML);
        
        // CODEGEN: Generating message contract since the operation LodgeFAXMessageXML is neither RPC nor document wrapped.
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeFAXMessageXML", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        LodgeFAXMessageXMLResponse LodgeFAXMessageXML(LodgeFAXMessageXMLRequest request);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeRENVATECMessageByURL", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        string LodgeRENVATECMessageByURL(string Username, string Pwd, string PhoneNumber, string RENVATECSubject, string RENVATECMessageText, string URL);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeXML", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        XmlNode LodgeXML(XmlNode docXML);
        
        [OperationContract(Action="http://www.messagenet.com.au/dotnet/LodgeXMLbyArg", ReplyAction="*")]
        [XmlSerializerFormatAttribute()]
        XmlNode LodgeXMLbyArg(string strdocXML);
    }
}
