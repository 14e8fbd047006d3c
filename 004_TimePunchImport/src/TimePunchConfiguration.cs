/*
 * Exposes the time-punch import settings as static properties over the app settings. Each getter
 * passes its key and a default value to the base class readers. The paired _KeyExists properties
 * report whether the key is actually present in Provider.AppSettings.
 */
using Brinofen.Configuration;


	public sealed class TimePunchConfiguration : MxAppSettingsBase
	{
		public static int DaysBeforeObsolete
		{
			// Age in days passed to DeleteArchivedXmlFiles for both the Archive and Errors
			// folders; the default is 14.
			get { return GetIntegerValue("DaysBeforeObsolete", 14); }
			set { SetIntegerValue("DaysBeforeObsolete", value); }
		}

		public static bool DaysBeforeObsolete_KeyExists
		{
			// True only when the key is configured, even though DaysBeforeObsolete still returns a
			// value without it.
			get { return Provider.AppSettings["DaysBeforeObsolete"] != null; }
		}

		public static string TimePunchImportFilePath
		{
			get { return GetStringValue("TimePunchImportFilePath", @"C:\Program Files\ObleTia\TimePunchRecords\"); }
			set { SetStringValue("TimePunchImportFilePath", value); }
		}

		public static bool TimePunchImportFilePath_KeyExists
		{
			get { return Provider.AppSettings["TimePunchImportFilePath"] != null; }
		}

		public static string TimePunchImportFileMask
		{
			// Search pattern passed to GetXmlFileList; the default selects .txt files.
			get { return GetStringValue("TimePunchImportFileMask", "*.txt"); }
			set { SetStringValue("TimePunchImportFileMask", value); }
		}

		public static bool TimePunchImportFileMask_KeyExists
		{
			get { return Provider.AppSettings["TimePunchImportFileMask"] != null; }
		}

		public static int TimePunchImportNumberOfFilesToProcess
		{
			// Caps the successful files handled per Process call; the default is 5.
			get { return GetIntegerValue("TimePunchImportNumberOfFilesToProcess", 5); }
			set { SetIntegerValue("TimePunchImportNumberOfFilesToProcess", value); }
		}

		public static bool TimePunchImportNumberOfFilesToProcess_KeyExists
		{
			get { return Provider.AppSettings["TimePunchImportNumberOfFilesToProcess"] != null; }
		}
	}
