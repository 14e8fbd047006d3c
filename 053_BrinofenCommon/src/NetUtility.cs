using System.Net;


namespace Brinofen.Common
{
    using Logging;
    using System.Web;
    using System;

    public static class NetUtility
    {
        private const int NOT_IE_BROWSER = -2;
        private const int UNKNOWN_IE_BROWSER = -1;

        public static string GetIP4Address(string ipAddr)
        {
            string ip4Address = string.Empty;

            // first try to find a name for the address
            foreach (IPAddress ip in Dns.GetHostAddresses(ipAddr))
            {
                if (ip.AddressFamily.ToString() == "InterNetwork")
                {
                    ip4Address = ip.ToString();
                    break;
                }
            }

            if (ip4Address != string.Empty)
            {
                return ip4Address;
            }

            // didn't find name - try to derive IP4 Address to get hostname
            foreach (IPAddress ip in Dns.GetHostAddresses(Dns.GetHostName()))
            {
                if (ip.AddressFamily.ToString() == "InterNetwork")
                {
                    ip4Address = ip.ToString();
                    break;
                }
            }
            
            return ip4Address;
        }

        public static String GetClientIpAddress(HttpRequest request)
        {
            var forwardedIpAddress = request.ServerVariables["HTTP_X_FORWARDED_FOR"];
            if (String.IsNullOrWhiteSpace(forwardedIpAddress))
            {
                return request.ServerVariables["REMOTE_ADDR"];
            }

            return forwardedIpAddress;
        }

        public static string GetUserBrowserForDisplay(HttpRequest request)
        {
            var ieMode = GetCorrectIeBrowserMode(request);

            if (ieMode == NOT_IE_BROWSER)
            {
                return request.Browser.Browser + " " + request.Browser.Version;
            }
            if (ieMode == UNKNOWN_IE_BROWSER)
            {
                return request.Browser.Browser + " Unknown Version";
            }
            return request.Browser.Browser + " " + ieMode;
        }

        /* The IE browser differs from all other browsers in special cases.
         *     MSIE field is only 7.0 for IE8, 9, 10 and older versions, 
         *  So then to get the correct browser mode, we have to parse a different header (strings came from qualys scanner).
         */
        public static int GetCorrectIeBrowserMode(HttpRequest request)
        {
            var userAgent = request.UserAgent;

            if (request.Browser.Browser != "IE" && request.Browser.Browser != "InternetExplorer")
                return NOT_IE_BROWSER;

            if (string.IsNullOrWhiteSpace(userAgent))
                return UNKNOWN_IE_BROWSER;

            if (userAgent.Contains("Trident/7.0"))
            {
                return 11;
            }
            if (userAgent.Contains("Trident/6.0")) 
            {
                return 10;
            }
            if (userAgent.Contains("Trident/5.0")) 
            {
                return 9;
            }
            if (userAgent.Contains("Trident/4.0")) 
            {
                return 8;
            }
            if (!userAgent.Contains("Trident"))
            {
                return 7;
            }
            return UNKNOWN_IE_BROWSER;
        }

    }
}
