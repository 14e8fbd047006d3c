using System;

namespace LiveLinkServiceUpdater
{
    [System.ComponentModel.RunInstaller(true)]
    public class UpdaterInstaller : System.Configuration.Install.Installer
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        #region Component Designer generated code

        internal System.ServiceProcess.ServiceProcessInstaller updaterServiceProcessInstaller;
        internal System.Diagnostics.PerformanceCounterInstaller updaterPerformanceCounterInstaller;
        internal System.ServiceProcess.ServiceInstaller updaterServiceInstaller;


        public UpdaterInstaller()
        {
            InitializeComponent();
        }

        protected override void OnBeforeInstall(System.Collections.IDictionary savedState)
        {
            base.OnBeforeInstall(savedState);

            ConfigureService();
        }

        protected override void OnBeforeUninstall(System.Collections.IDictionary savedState)
        {
            base.OnBeforeUninstall(savedState);

            ConfigureService();
            try
            {
                System.ServiceProcess.ServiceController controller = new System.ServiceProcess.ServiceController(Brinofen.Common.LiveLink.WindowsService.LiveLinkServiceUpdaterName);
                controller.Stop();
            }
            catch (Exception)
            {
            }
        }

        protected override void OnAfterInstall(System.Collections.IDictionary savedState)
        {
            base.OnAfterInstall(savedState);
            try
            {
                System.ServiceProcess.ServiceController controller = new System.ServiceProcess.ServiceController(Brinofen.Common.LiveLink.WindowsService.LiveLinkServiceUpdaterName);
                controller.Start();
            }
            catch (Exception)
            {
            }
        }

        private void ConfigureService()
        {
            updaterServiceProcessInstaller = new System.ServiceProcess.ServiceProcessInstaller();
            updaterServiceInstaller = new System.ServiceProcess.ServiceInstaller();
            updaterPerformanceCounterInstaller = new System.Diagnostics.PerformanceCounterInstaller();

            updaterServiceProcessInstaller.Account = System.ServiceProcess.ServiceAccount.LocalSystem;
            updaterServiceProcessInstaller.Password = null;
            updaterServiceProcessInstaller.Username = null;

            updaterServiceInstaller.Description = "ObleTia Updater Service - Service is responsible for updating the LiveLink service";
            updaterServiceInstaller.ServiceName = Brinofen.Common.LiveLink.WindowsService.LiveLinkServiceUpdaterName;
            updaterServiceInstaller.DisplayName = "ObleTia Updater";
            updaterServiceInstaller.StartType = System.ServiceProcess.ServiceStartMode.Automatic;

            Installers.AddRange(new System.Configuration.Install.Installer[]
            {
                updaterServiceProcessInstaller,
                updaterServiceInstaller
            });
        }

        #endregion

        #region Clean up any resources being used.

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param> 
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion
    }
}
