using System.ServiceProcess;

namespace LiveLinkServiceUpdater
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        static void Main()
        {
            ServiceBase[] ServicesToRun;
            ServicesToRun = new ServiceBase[] 
            { 
                new Updater() 
            };
            // Blocks until the service stops; the process must be launched by the service control
            // manager.
            ServiceBase.Run(ServicesToRun);
        }
    }
}
