/*
 * Wraps the ASP.NET runtime cache in static generic Insert and Get calls. Each access goes through
 * AspNetCache, which ensures an HttpRuntime instance exists before returning the process-wide
 * HttpRuntime.Cache, so every caller shares one store.
 */
using System;
using Brinofen.Common.Exceptions;
using System.Web.Caching;
using System.Web;

namespace Brinofen.Common.Cache
{
    public class CommonCache
    {

        static HttpRuntime _httpRuntime;
        static object _lock = new object();

        static System.Web.Caching.Cache AspNetCache
        {
            get
            {
                EnsureHttpRuntime();
                return HttpRuntime.Cache;
            }
        }

        /// <summary>
        /// Double-checked lock: the outer test skips locking once the instance exists, and the
        /// inner one keeps two racing threads from both constructing it.
        /// </summary>
        static void EnsureHttpRuntime()
        {
            if (_httpRuntime == null)
            {
                try
                {
                    System.Threading.Monitor.Enter(_lock);
                    if (_httpRuntime == null)
                    {
                        _httpRuntime = new HttpRuntime();
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(_lock);
                }
            }
        }

        public static void Insert<T>(string key, T value, DateTime absoluteExpiration, TimeSpan slidingExpiration)
        {
            // No cache dependency is attached. The ASP.NET cache rejects a call that sets both an
            // absolute and a sliding expiration, so one of them must be the framework's
            // NoAbsoluteExpiration or NoSlidingExpiration value.
            AspNetCache.Insert(key,
                        value,
                        null,
                        absoluteExpiration,
                        slidingExpiration);
        }

        /// <summary>
        /// A missing key yields null, which casts to null for a reference type T but throws for a
        /// non-nullable value type.
        /// </summary>
        public static T Get<T>(string key)
        {
            return (T)AspNetCache.Get(key);
        }

        internal static int Count { get { return AspNetCache.Count; } }
    }
}
