' Makes web requests built by the eRetailer base client use LiveLinkConfiguration's keep-alive
' setting.
Imports System.Net

Public Class LiveLinkWebService
  Inherits eRetailer.eRetailer

  Protected Overrides Function GetWebRequest(uri As Uri) As WebRequest
    ' The base request must be an HttpWebRequest, or CType throws InvalidCastException.
    Dim w As HttpWebRequest = CType(MyBase.GetWebRequest(uri), HttpWebRequest)
    w.KeepAlive = LiveLinkConfiguration.WebRequestKeepAlive
    Return w
  End Function
End Class
