/*
 * Sets ASP.NET response cache headers so that clients and proxies neither store nor reuse the
 * response, with an expiry already in the past. A null response is ignored.
 */
using System;
using System.Web;

namespace Brinofen.Common.Http
{
    public static class ResponseCacheUtil
    {
        public static void SetNoCacheResponseHeaders(HttpResponse response)
        {
            if (response == null)
                return;

            response.Cache.SetCacheability(HttpCacheability.NoCache);
            response.Cache.SetNoStore();
            response.Cache.SetRevalidation(HttpCacheRevalidation.AllCaches);
            response.Cache.SetExpires(DateTime.Now.AddDays(-1));
        }
    }
}
