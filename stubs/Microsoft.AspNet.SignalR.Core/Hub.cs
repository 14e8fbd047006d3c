// Stand-in for the ASP.NET SignalR server library (not served): a hub base class, the global hub
// context and MapSignalR, with the members the program calls. There is no transport: no client can
// connect, so OnConnected runs only when a caller invokes it. A call on a hub context's clients
// (Clients.All.X(...), Clients.Client(id).X(...)) is written to Trace and completes at once.
using System;
using System.Diagnostics;
using System.Dynamic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR.Hubs;
using Microsoft.AspNet.SignalR.Infrastructure;

namespace Microsoft.AspNet.SignalR
{
    public abstract class Hub : IDisposable
    {
        public HubCallerContext Context { get; set; }

        public virtual Task OnConnected()
        {
            return Task.FromResult<object>(null);
        }

        public void Dispose() { }
    }

    public interface IHubContext
    {
        IHubConnectionContext<dynamic> Clients { get; }
    }

    public static class GlobalHost
    {
        public static IConnectionManager ConnectionManager { get; } = new HubConnectionManager();

        private sealed class HubConnectionManager : IConnectionManager
        {
            public IHubContext GetHubContext<T>() where T : Hub
            {
                return new HubContext(typeof(T).Name);
            }
        }

        private sealed class HubContext : IHubContext
        {
            public HubContext(string hub) { Clients = new HubClients(hub); }
            public IHubConnectionContext<dynamic> Clients { get; }
        }

        private sealed class HubClients : IHubConnectionContext<object>
        {
            private readonly string _hub;
            public HubClients(string hub) { _hub = hub; }
            public object All => new ClientProxy(_hub, "All");
            public object Client(string connectionId) => new ClientProxy(_hub, connectionId);
        }

        private sealed class ClientProxy : DynamicObject
        {
            private readonly string _hub;
            private readonly string _target;
            public ClientProxy(string hub, string target) { _hub = hub; _target = target; }

            public override bool TryInvokeMember(InvokeMemberBinder binder, object[] args, out object result)
            {
                Trace.WriteLine(string.Format("SignalR {0} -> {1}.{2}({3})", _hub, _target, binder.Name, string.Join(", ", args.Select(a => Convert.ToString(a)))));
                result = Task.FromResult<object>(null);
                return true;
            }
        }
    }
}

namespace Microsoft.AspNet.SignalR.Hubs
{
    public class HubCallerContext
    {
        public HubCallerContext(string connectionId) { ConnectionId = connectionId; }
        public string ConnectionId { get; }
    }

    public interface IHubConnectionContext<T>
    {
        T All { get; }
        T Client(string connectionId);
    }
}

namespace Microsoft.AspNet.SignalR.Infrastructure
{
    public interface IConnectionManager
    {
        IHubContext GetHubContext<T>() where T : Hub;
    }
}

namespace Owin
{
    public static class OwinExtensions
    {
        /// <summary>Marks the hubs as mapped at the default "/signalr" path of the app.</summary>
        public static IAppBuilder MapSignalR(this IAppBuilder app)
        {
            app.Properties["signalr.path"] = "/signalr";
            return app;
        }
    }
}
