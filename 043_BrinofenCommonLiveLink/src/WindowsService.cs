using Microsoft.Win32;
using System;
using System.Diagnostics;

using System.IO;

namespace Brinofen.Common.LiveLink
{


	public class WindowsService
	{
		/// <summary>
		///The base location of MX.LiveLink.Service in Registry
		///Format method call with serviceName to get the full location
		/// </summary>
		private const string _livelinkServiceLocationRegistryKey = @"SYSTEM\CurrentControlSet\services\{0}\";

		/// <summary>
		/// The key in the location where the full path for MX.LiveLink.Service is found
		/// </summary>
		private const string _livelinkServiceLocationRegistryKeyName = "ImagePath";

		/// <summary>
		/// Gets the Registry Key for the LiveLink
		/// </summary>
		public static string LiveLinkServiceRegistryKey = @"SOFTWARE\ObleTia\LiveLinkService\";

		/// <summary>
		/// Gets the Registry Key Name that stores the StoreNumber
		/// </summary>
		public static string LiveLinkServiceRegistryKeyNameStoreNumber = @"StoreNumber";

		/// <summary>
		/// Command codes start at 128 and run without gaps to 140.
		/// </summary>
		public enum LiveLinkServiceCommandType
		{
			ServiceUpdate = 128,
			ServiceRestart = 129,
			ImportData = 130,
			SendData = 131,
			SendSystemInfo = 132,
			ProcessAwake = 133,
			RetrieveMessage = 134,
			RefreshEntity = 135,
			RecreateLiveLinkID=136,
			ReActivateLiveLink=137,
			RefreshConfiguration=138,
			ExpireLease=139,
			SyncLocalUsers=140
		}

		/// <summary>
		/// Gets the name of the LiveLink service
		/// </summary>
		public static string LiveLinkServiceName { get { return "MXLIVELINK"; } }

		/// <summary>
		/// Gets the name of the LiveLink Service Updater
		/// </summary>
		public static string LiveLinkServiceUpdaterName { get { return "MXLIVELINKUPDATER"; } }

		/// <summary>
		/// Gets the name of the LiveLink service process
		/// </summary>
		public static string LiveLinkProcessName { get { return "LiveLink"; } }

		/// <summary>
		/// Gets the name of the LiveLink service helper process
		/// </summary>
		public static string LiveLinkServiceHelperProcessName { get { return "LiveLinkSericeHelper"; } }

		/// <summary>
		/// Method to get the service executable path from registry
		/// </summary>
		/// <param name="serviceName">name of the service</param>
		/// <returns></returns>
		public static string GetServicePath(string serviceName)
		{
			// Get the registry
			var registryKeyLocation = string.Format(_livelinkServiceLocationRegistryKey, serviceName);
			// Reads under HKEY_LOCAL_MACHINE; serviceName fills the {0} slot, e.g. "MXLIVELINK"
			// gives SYSTEM\CurrentControlSet\services\MXLIVELINK\. The opened key is not disposed
			// here.
			var registry = Registry.LocalMachine.OpenSubKey(registryKeyLocation);
			// Returns null rather than throwing when the service is not installed.
			if (registry == null) return null;

			// Get the value
			var registryValue = registry.GetValue(_livelinkServiceLocationRegistryKeyName);
			// Returns null when the service key exists but has no ImagePath value.
			if (registryValue == null) return null;

			// Clean value and get dir path
			return Path.GetDirectoryName(Convert.ToString(registryValue).Replace('"', ' ').Trim());
		}

		/// <summary>
		/// Method to know if the process is running
		/// </summary>
		/// <param name="processName">process</param>
		/// <returns></returns>
		public static bool CheckProcessRunning(string processName)
		{
			// The name is matched without the ".exe" extension.
			var processArray = Process.GetProcessesByName(processName);

			// Any instance at all, including the caller's own process, counts as running.
			if (processArray.Length > 0) return true;

			return false;
		}

		/// <summary>
		/// Method to know if more than one instance of the process is running
		/// </summary>
		/// <param name="processName">process</param>
		/// <returns></returns>
		public static bool CheckAlreadyRunning(string processName)
		{
			var processArray = Process.GetProcessesByName(processName);

			// Counts the caller too when it has the same name, so more than one means another copy
			// is already running.
			if (processArray.Length > 1) return true;

			return false;
		}
	}
}
