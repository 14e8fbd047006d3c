''' <summary>
''' Downloads a URL to a local file over HTTP and builds the proxy used for such requests. GetFile
''' streams the response body into the file and reports the outcome through its return value and the
''' ErrorMessage parameter instead of throwing. Proxy turns configuration strings into an IWebProxy
''' that callers can pass to GetFile.
''' </summary>
Public Class HttpDownload

    ''- Date Created: May 31, 2003
    ''- Date Modified: July 28, 2003 (Added download progress counter)
    ''- Purpose: Downloads a file using HTTP.

    Public Shared Function GetFile( _
        ByVal url As String, ByVal LocalFile As String, _
        ByRef ErrorMessage As String, Optional ByVal Proxy As System.Net.IWebProxy = Nothing, _
        Optional ByVal TimeOut As Int32 = 30000) As Boolean

        Dim blnAns As Boolean = False
        ' Cleared first, so an empty message after the call means success.
        ErrorMessage = String.Empty

        Try
            ' Create request and response objects.
            Dim refHTTPReq As Net.HttpWebRequest = Net.WebRequest.Create(url)
            refHTTPReq.Timeout = TimeOut
            refHTTPReq.Proxy = Proxy

            ' Try to set the user agent with simple lightweight code
            Try
                ' The user agent is the running executable's name without its extension; if the
                ' command line cannot be read, the fixed fallback is used.
                refHTTPReq.UserAgent = System.IO.Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs(0))
            Catch ex As Exception
                refHTTPReq.UserAgent = "RENVATEC-unknown"
            End Try

            ' Error status codes and timeouts surface here as WebException and end in the catch
            ' below with False.
            Dim refHTTPRes As Net.HttpWebResponse = refHTTPReq.GetResponse

            ' Set the length of the file to be downloaded.
            Dim intFileLen As Int64 = refHTTPRes.ContentLength

            Dim refStream As IO.Stream = refHTTPRes.GetResponseStream

            ' Data variables.
            Dim intBlock As Int32 = 131072
            Dim intLen As Int32 = 0
            Dim intTotal As Int64 = 0
            ' VB array bounds make this intBlock + 1 bytes long; each Read fills at most intBlock
            ' of them.
            Dim bytData() As Byte = New Byte(intBlock) {}
            Dim fs As IO.FileStream = Nothing
            Try
            fs = New IO.FileStream(LocalFile, IO.FileMode.Create, IO.FileAccess.Write)

            Do
                intLen = refStream.Read(bytData, 0, intBlock)
                intTotal = intTotal + intLen
                fs.Write(bytData, 0, intLen)
            Loop Until intLen = 0

            Finally
            ' Cleanup.
            If fs IsNot Nothing Then fs.Close()
            refStream.Close()
            refHTTPRes.Close()
            End Try

            ' Blank string = success.
            If intFileLen > 0 And intFileLen = intTotal Or intFileLen <= 0 Then
                blnAns = True
            Else
                blnAns = False
                ErrorMessage = "Bytes received does not match expected length"
            End If

        Catch ex As Net.WebException
            blnAns = False
            ErrorMessage = ex.Message

        Catch ex As Exception
            blnAns = False
            ErrorMessage = ex.Message

        End Try

        Return blnAns

    End Function

    Public Shared Function Proxy(ByVal webServiceProxy As String, _
        Optional ByVal webServiceProxyAuth As String = "NONE", _
        Optional ByVal webServiceProxyUser As String = "", _
        Optional ByVal webServiceProxyPassword As String = "", _
        Optional ByVal webServiceProxyDomain As String = "", _
        Optional ByVal webServiceDestinationUrl As String = "") _
        As System.Net.IWebProxy

        Dim webProxy As System.Net.IWebProxy

        'Proxy
        Select Case webServiceProxy.Trim.ToUpper
            ' The proxy setting is matched after Trim and ToUpper: "none" means a direct
            ' connection, a blank or USE_IE_PROXY means the system proxy, and anything else is
            ' taken as the proxy address.
            Case "NONE"
                'No Proxy
                Return Nothing
            Case String.Empty, "USE_IE_PROXY"
                webProxy = System.Net.WebRequest.GetSystemWebProxy()
            Case Else
                webProxy = New System.Net.WebProxy(webServiceProxy)
        End Select


        'Proxy Authentication 
        Select Case webServiceProxyAuth.Trim.ToUpper
            Case "NONE"

            Case String.Empty, "WINDOWS-CURRENTUSER"
                'Windows Current User
                webProxy.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' Any other value is used as the authentication scheme name in a CredentialCache entry
            ' for the proxy chosen for the destination URL, so webServiceDestinationUrl must be a
            ' valid absolute URI here or New Uri throws.
            Case Else
                'Windows User
                webServiceProxyUser = webServiceProxyUser
                webServiceProxyPassword = webServiceProxyPassword
                webServiceProxyDomain = webServiceProxyDomain
                Dim user As New System.Net.NetworkCredential(webServiceProxyUser, webServiceProxyPassword, webServiceProxyDomain)
                Dim crd As New System.Net.CredentialCache()
                crd.Add(webProxy.GetProxy(New Uri(webServiceDestinationUrl)), webServiceProxyAuth, user)
                webProxy.Credentials = crd

        End Select

        Return webProxy

    End Function

End Class
