/*
 * Stops, refreshes and restarts another Windows service, the one named LiveLinkServiceName, in
 * response to custom control codes. CustomCommand maps a code to a command and picks UpdateService
 * or RestartService, and both go through StopService and StartService, which change the service
 * state and poll until it settles. UpdateService finds the service's install folder from its
 * ImagePath registry value, stops the service, copies files from an Upgrade subfolder over the
 * installed ones and starts it again. Failures are written to the trace log and caught rather than
 * thrown out of CustomCommand.
 */
using System;
using System.ComponentModel;
using System.Configuration.Install;
using System.IO;
using System.Security.Principal;
using System.ServiceProcess;
using System.Threading;
using Microsoft.Win32;
using static Brinofen.Common.LiveLink.WindowsService;
using RENVATEC.Utilities;

namespace LiveLinkServiceUpdater
{
    public class UpdaterEngine
    {
        /// <summary>
        /// Formatted with the service name: a service called Svc gives
        /// SYSTEM\CurrentControlSet\services\Svc\, the key under HKLM where Windows keeps each
        /// service's settings.
        /// </summary>
        private const string _livelinkServiceRegistryKey = @"SYSTEM\CurrentControlSet\services\{0}\";
        /// <summary>
        /// Value under that key holding the service's executable path, possibly quoted;
        /// UpdateService takes its directory as the install folder.
        /// </summary>
        private const string _livelinkServiceRegistryKeyName = @"ImagePath";
        /// <summary>
        /// Used as the source argument for every log entry written here.
        /// </summary>
        private const string _serviceType = "LiveLinkServiceUpdater";

        /// <summary>
        /// Poll interval and count for StartService and StopService: 120 polls of 1000 ms wait at
        /// most about 120 seconds for a state change, and the failure log prints the retry count as
        /// seconds, which matches only while the interval stays at 1000 ms.
        /// </summary>
        private const int _serviceWaitPeriod = 1000;
        private const int _serviceWaitRetries = 120; 

        /// <summary>
        /// Extra wait in UpdateService between a confirmed stop and the first file copy.
        /// </summary>
        private const int _pauseBeforeCopy = 30000;  // 30 seconds in milliseconds
        
        /// <summary>
        /// Member names become subfolder names through ToString, so renaming a member changes the
        /// folder looked up under the install folder; UpdateService reads Upgrade.
        /// </summary>
        private enum UpdatePath
        {
            Upgrade,
            Download,
            Backup,
        };

        /// <summary>
        /// The constructor, Start and Stop only write log entries; all work happens when the
        /// hosting service passes in a custom command.
        /// </summary>
        public UpdaterEngine()
        {
            MxLogger.LogInformation(MxLogger.LogCategory.General, 0, 0, _serviceType, null, "Service initialising...");
        }

        public void Start(String[] args)
        {
            MxLogger.LogInformation(MxLogger.LogCategory.General, 0, 0, _serviceType, null, "Engine Start");
        }

        public void Stop()
        {
            MxLogger.LogInformation(MxLogger.LogCategory.General, 0, 0, _serviceType, null, "Engine Stop");
        }

        /// <summary>
        /// Returns false only when the code is not a defined LiveLinkServiceCommandType, so the
        /// caller can fall back to default handling; any defined code returns true, even if the
        /// command threw or has no case below.
        /// </summary>
        public bool CustomCommand(int command)
        {
            try
            {
                MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Received custom command: {0}", command.ToString());

                if (!Enum.IsDefined(typeof(LiveLinkServiceCommandType), command))
                {
                    return false;
                }

                LiveLinkServiceCommandType Command = (LiveLinkServiceCommandType)command;
                MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Translated custom command: {0}", Command.ToString());

                // A new controller per command, aimed at the service named LiveLinkServiceName
                // rather than at this updater.
                ServiceController controller = new ServiceController(LiveLinkServiceName);

                switch (Command)
                {
                    case LiveLinkServiceCommandType.ServiceUpdate:
                            UpdateService(controller);
                        break;

                    case LiveLinkServiceCommandType.ServiceRestart:
                            RestartService(controller);
                        break;

                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // The exception is only traced at verbose priority, and true is still returned.
                MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Exception occurred processing custom command. Exception: {0}",ex.ToString());
            }

            return true;
        }

        /// <summary>
        /// Nothing is stopped until the install folder is known, so a missing registry key or value
        /// ends the method with the service untouched. Once a stop succeeds, every later path tries
        /// to start the service again.
        /// </summary>
        protected void UpdateService(ServiceController controller)
        {
            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Updating service...");
            String ServicePath = String.Empty;

            try
            {
                // OpenSubKey returns null for a missing key, so the next line then throws and the
                // catch below ends the update.
                var LiveLinkRegistryKey = Registry.LocalMachine.OpenSubKey(String.Format(_livelinkServiceRegistryKey, LiveLinkServiceName));
                var RegistryValue = LiveLinkRegistryKey.GetValue(_livelinkServiceRegistryKeyName);

                if (RegistryValue == null)
                {
                    MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Could not determine service path. Failed to get registry entry for service ({0}).", controller.ServiceName);
                    return;
                }

                // Quotes become spaces and are trimmed off before the directory is taken: a value
                // of "C:\App\Svc.exe" in quotes gives C:\App.
                ServicePath = Path.GetDirectoryName(Convert.ToString(RegistryValue).Replace('"', ' ').Trim());
                MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "LiveLink service location:[{0}]",ServicePath);
            }
            catch (Exception ex)
            {
                MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Exception occurred getting service path from registry. Exception: {0}", ex.ToString());
                return;
            }

            // Need to stop service to copy new version over
            if (!StopService(controller))
            {
                // If the stop fails or the service is in some other state, the update is abandoned
                // and no files are copied.
                return;
            }

            try
            {
                // Pause to give it a chance to settle
                Thread.Sleep(_pauseBeforeCopy);

                // An install folder of C:\App gives C:\App\Upgrade.
                String UpgradePath = Path.Combine(ServicePath, UpdatePath.Upgrade.ToString());
                // Returning here, or on an exception below, starts the service again first.
                if (!Directory.Exists(UpgradePath))
                {
                    MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Upgrade directory does not exist [{0}].",UpgradePath);
                    StartService(controller);
                    return;    
                }

                // Only files directly inside Upgrade are copied, each flat into the install
                // folder; subfolders are not walked.
                foreach (String file in Directory.GetFiles(UpgradePath))
                {
                    try
                    {
                        String SourceFile = Path.GetFullPath(file);

                        // Skips .config files unless the name contains .exe in any case:
                        // Settings.config is skipped but Svc.exe.config is copied over the
                        // installed one.
                        if ((String.Compare(Path.GetExtension(file), ".CONFIG", StringComparison.OrdinalIgnoreCase) == 0) && (!file.ToUpper().Contains(".EXE")))
                        {
                            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Upgrade: Skipping {0}", SourceFile);
                            continue;
                        }

                        String DestFile = Path.Combine(ServicePath, Path.GetFileName(file));

                        MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Upgrade: Copying {0} to {1}", SourceFile, DestFile);

                        // Existing file may be read only - if it is then clear the flag
                        if (File.Exists(DestFile) && ((File.GetAttributes(DestFile) & FileAttributes.ReadOnly) == FileAttributes.ReadOnly))
                        {
                            File.SetAttributes(DestFile, File.GetAttributes(DestFile) & ~FileAttributes.ReadOnly);
                        }
                        // Overwrite replaces the installed copy; a failure for one file is logged
                        // and the loop goes on, so the start below can follow a partial copy.
                        File.Copy(SourceFile, DestFile, true);
                    }
                    catch (Exception ex)
                    {
                        MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Exception occurred copying file with new version. Exception: {0}", ex.ToString());
                    }
                }

                // A failed start skips the completion log below; StartService has already logged
                // the failure.
                if (!StartService(controller))
                {
                    return;
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Exception occurred upgrading service with new version. Exception: {0}", ex.ToString());
                StartService(controller);
                return;
            }

            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) version upgrade complete", controller.ServiceName);
        }

        /// <summary>
        /// A failed or refused stop leaves the service as it is and skips the start.
        /// </summary>
        protected void RestartService(ServiceController controller)
        {
            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Restarting service ({0})", controller.ServiceName);

            if (!StopService(controller))
            {
                return;
            }

            StartService(controller);
        }

        /// <summary>
        /// Returns true if the service is running, either already or within the wait period after
        /// Start; a timeout or any other state, such as a pending one, returns false, and other
        /// states are left alone.
        /// </summary>
        protected bool StartService(ServiceController controller)
        {
            ServiceControllerStatus Status = controller.Status;

            switch (Status)
            {
                case ServiceControllerStatus.Stopped:
                    {
                        MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Attempting to start service ({0})", controller.ServiceName);

                        bool Success = false;
                        controller.Start();

                        for (int i = 0; i < _serviceWaitRetries; ++i)
                        {
                            Thread.Sleep(_serviceWaitPeriod);
                            // Refresh is needed because the controller caches Status; without it
                            // the loop would keep reading the old value and always time out.
                            controller.Refresh();

                            if (controller.Status == ServiceControllerStatus.Running)
                            {
                                Success = true;
                                break;
                            }
                        }

                        if (!Success)
                        {
                            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) failed to be started in {1} seconds", controller.ServiceName, _serviceWaitRetries);
                        }
                        else
                        {
                            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) started", controller.ServiceName );
                        }
                        return Success;
                    }
                case ServiceControllerStatus.Running:
                    {
                        MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) already running. Not attempting to start again",controller.ServiceName );
                    }
                    return true;

                default:
                    MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) has an unhandled status ({1}). Not attempting to stop", controller.ServiceName, controller.Status.ToString());
                    return false;
            }
        }

        /// <summary>
        /// Returns true if the service is stopped, either already or within the wait period after
        /// Stop; it returns false when a running service reports CanStop false, when the wait times
        /// out, or for any other state.
        /// </summary>
        protected bool StopService(ServiceController controller)
        {
            ServiceControllerStatus Status = controller.Status;

            switch (Status)
            {
                case ServiceControllerStatus.Stopped:
                    {
                        MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) already stopped. Not attempting to stop again.",controller.ServiceName );
                    }
                    return true;

                case ServiceControllerStatus.Running:
                    {
                        // CanStop false on a running service ends here without sending a stop
                        // request.
                        if (!controller.CanStop)
                        {
                            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) can not be stopped. Check permissions for updater service.", controller.ServiceName);
                            return false;
                        }

                        MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Attempting to stop service ({0})",controller.ServiceName);

                        bool Success = false;
                        controller.Stop();

                        for (int i = 0; i < _serviceWaitRetries; ++i)
                        {
                            Thread.Sleep(_serviceWaitPeriod);
                            controller.Refresh();

                            if (controller.Status == ServiceControllerStatus.Stopped)
                            {
                                Success = true;
                                break;
                            }
                        }

                        if (!Success)
                        {
                            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) failed to be stopped in {1} seconds.", controller.ServiceName, _serviceWaitRetries);
                        }
                        else
                        {
                            MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) stopped", controller.ServiceName);
                        }
                        return Success;
                    }
                default:
                    MxLogger.LogInformationToTrace(0, MxLogger.LogPriority.Verbose, _serviceType, null, "Service ({0}) has an unhandled status ({1}). Not attempting to stop.", controller.ServiceName, controller.Status.ToString());
                    return false;

            }
        }
        
    }
}
