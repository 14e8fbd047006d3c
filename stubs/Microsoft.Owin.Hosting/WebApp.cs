// Stand-in for Microsoft.Owin.Hosting (not served). WebApp.Start(url) finds the caller's Startup class
// (a class named Startup with Configuration(IAppBuilder)) and runs its Configuration, as OWIN's
// convention does; it opens no HTTP listener, so no client can connect to the address. Disposing the
// returned host ends it.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using Owin;

namespace Microsoft.Owin.Hosting
{
    public static class WebApp
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static IDisposable Start(string url)
        {
            if (string.IsNullOrEmpty(url)) throw new ArgumentNullException(nameof(url));
            var caller = Assembly.GetCallingAssembly();
            var startup = caller.GetTypes().FirstOrDefault(t => t.Name == "Startup" && t.GetMethod("Configuration", new[] { typeof(IAppBuilder) }) != null);
            if (startup == null) throw new EntryPointNotFoundException("No Startup class with Configuration(IAppBuilder) in " + caller.GetName().Name);
            var app = new AppBuilder();
            app.Properties["host.Addresses"] = url;
            startup.GetMethod("Configuration", new[] { typeof(IAppBuilder) }).Invoke(Activator.CreateInstance(startup), new object[] { app });
            return new Host(app);
        }

        private sealed class AppBuilder : IAppBuilder
        {
            public IDictionary<string, object> Properties { get; } = new Dictionary<string, object>();
        }

        private sealed class Host : IDisposable
        {
            private readonly AppBuilder _app;
            public Host(AppBuilder app) { _app = app; }
            public void Dispose() { _app.Properties.Clear(); }
        }
    }
}
