// Stand-in for Owin.dll (not served): the application builder that a Startup class configures.
// Only what the program's Startup and the SignalR stand-in use: the builder's property bag.
using System.Collections.Generic;

namespace Owin
{
    public interface IAppBuilder
    {
        IDictionary<string, object> Properties { get; }
    }
}
