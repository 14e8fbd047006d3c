/*
 * Sends a payload to a URI as JSON with a chosen HTTP method and returns a typed result.
 */
using System;

namespace Brinofen.Common.Rest
{
    public interface IWebSender
    {
        TR SendObjectToUrlAsJson<T, TR>(T payload, string method, Uri uri);

        bool IgnoreCertificateErrors { get; set; }

    }
}
