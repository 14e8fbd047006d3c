namespace Brinofen.Services.LiveLink
{
	using System;
	using RENVATEC.Utilities;
	using System.Reflection;
	using System.Collections.Generic;
	using Brinofen.Data.LiveLink;
	using Brinofen.Common.Data;

	/// <summary>
	/// Contains services related to the LiveLink database.
	/// </summary>
	public static class LiveLinkService
	{
		/// <summary>
		/// Installs or upgrades the database schema.
		/// Installs LiveLink specific database objects
		/// </summary>
		/// <param name="connectionString">Connection string for the database to install/upgrade</param>
		public static void InstallSchema(String connectionString)
		{
			String result = String.Empty;
			List<String> logMessages = null;

			// Uses the assembly holding LiveLinkFactory to find the schema scripts to install or
			// upgrade for this connection.
			DbInstaller.VersionCheckInstall(Assembly.GetAssembly(typeof(LiveLinkFactory)), connectionString, out result, out logMessages);

			// Install log messages are written at information level; the result string is not
			// checked here.
			if (logMessages != null && logMessages.Count > 0)
			{
				foreach (String logMessage in logMessages)
				{
					MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, logMessage);
				}
			}
		}

	}
}
