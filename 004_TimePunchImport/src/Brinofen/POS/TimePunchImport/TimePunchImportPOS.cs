/*
 * Reads tab-separated time-punch text files from a configured folder, turns each line into a
 * SalesMain, and saves each file's rows through SalesMainService in one transaction. Process walks
 * the matching files and calls ProcessFile on each. It archives every attempted file to "Archive",
 * or to "Errors" when an exception escaped, and stops after a configured number of successful
 * files. It then deletes old files from both folders. GetPunchType and GetEmployeeNumber convert
 * the first and fourth fields of each line.
 */
using Brinofen.POS.TimePunchImport.BusinessObjects;
using Brinofen.POS.TimePunchImport.Services;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;
using RENVATEC.Utilities.RENVATECUtils;
using System;
using System.IO;
using System.Data.SqlClient;
using System.Windows.Forms;
using SalesMainService = Brinofen.POS.TimePunchImport.Services.SalesMainService;

namespace Brinofen.POS.TimePunchImport
{
    public class TimePunchImportPOS
    {
		public void DataProcess(int entityId)
		{
			Process(entityId);
		}

		private void Process(int entityId)
		{
			FileInfo[] timePunchFileList = XMLFilesService.GetXmlFileList(TimePunchConfiguration.TimePunchImportFilePath, TimePunchConfiguration.TimePunchImportFileMask);
			if (timePunchFileList == null || timePunchFileList.Length == 0)
			{
				MxLogger.LogInformation(MxLogger.LogCategory.TimePunchImport, "No TimePunchImport files to process");
				return;
			}

			int filesProcessed = 0;
			foreach (FileInfo timePunchFile in timePunchFileList)
			{
				// Reset for each file, so an earlier failure does not send later files to Errors.
				string archiveFolder = "Archive";

				try
				{
					ProcessFile(timePunchFile, entityId);
					filesProcessed++;
					Application.DoEvents();
				}
				catch (Exception ex)
				{
					// Reached for read and parse errors rethrown by ProcessFile and for exceptions
					// from the service. A false return from the service is only logged, so that
					// file still goes to Archive.
					archiveFolder = "Errors";
					MxLogger.LogError(MxLogger.LogCategory.TimePunchImport, "Exception occurred processing TimePunchImport file: {0} Error: {1}", timePunchFile.FullName, ex.ToString());
				}
				finally
				{
					// Runs in finally, so every attempted file is archived whether or not it
					// imported.
					ManageFiles.ArchiveFile(timePunchFile.FullName, ManageFiles.ArchiveFolderStyle.ArchiveFolderWithinFilePath, ManageFiles.ArchiveFileNameStyle.DateTimeStampFileName, archiveFolder);
				}

				// Only successful files count toward the limit. With the default of 5, the loop
				// stops after the fifth success; failed files are archived but do not count. With
				// a limit of 0 or less, the loop ends after the first file.
				if (filesProcessed >= TimePunchConfiguration.TimePunchImportNumberOfFilesToProcess)	break;
			}

			try
			{
				// Cleanup errors are logged and swallowed so they do not affect the imported data.
				// The folder names match those passed to ArchiveFile.
				XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(TimePunchConfiguration.TimePunchImportFilePath, "Archive"), TimePunchConfiguration.DaysBeforeObsolete);
				XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(TimePunchConfiguration.TimePunchImportFilePath, "Errors"), TimePunchConfiguration.DaysBeforeObsolete);
			}
			catch (Exception ex)
			{
				MxLogger.LogError(MxLogger.LogCategory.TimePunchImport, "Exception occurred deleting obsolete TimePunchImport files. Exception: {0}", ex.ToString());
			}
		}

		private void ProcessFile(FileInfo timePunchFile, int entityId)
		{
			SalesMainList timePunchRecords = new SalesMainList();

			try
			{
				using (TextReader reader = File.OpenText(timePunchFile.FullName))
				{
					string timePunchRecord;

					while ((timePunchRecord = reader.ReadLine()) != null)
					{
						// Field order is 0 punch type, 1 date, 2 time, 3 employee. Later fields
						// are ignored, and missing or empty ones keep their defaults (null
						// subtype, DateTime.MinValue, clerk 0). Any parse error aborts the whole
						// file before anything is saved.
						string[] timePunchItem = timePunchRecord.Split('\t');
						SalesMain timePunch = new SalesMain();

						for (int i = 0; i < timePunchItem.Length; i++)
						{
							switch (i)
							{
								case 0:
									if (!string.IsNullOrEmpty(timePunchItem[i]))
									{
										timePunch.RecordSubType = GetPunchType(timePunchItem[i]);
									}
									break;
								case 1:
									if (!string.IsNullOrEmpty(timePunchItem[i]))
									{
										// A null provider means the current culture is used. The
										// result is midnight of the given day-month-year date.
										timePunch.PollDate = DateTime.ParseExact(timePunchItem[i], "dd-MM-yyyy", null);
									}
									break;
								case 2:
									if (!string.IsNullOrEmpty(timePunchItem[i]))
									{
										// Relies on case 1 having run first, which the ascending
										// loop ensures. For example, "14:30" adds 14 h 30 min to
										// the date. If field 1 was empty, the time is added to
										// DateTime.MinValue.
										timePunch.PollDate = timePunch.PollDate.Add(TimeSpan.Parse(timePunchItem[i]));
									}
									break;
								case 3:
									if (!string.IsNullOrEmpty(timePunchItem[i]))
									{
										timePunch.ClerkId = GetEmployeeNumber(timePunchItem[i]);
									}
									break;
								default:
									break;
							}
						}

						// The entity comes from the caller, not the file, so every row in a run
						// gets the same entity.
						timePunch.EntityId = entityId;
						timePunchRecords.Add(timePunch);
						// DoEvents on each line keeps the Windows Forms message loop responsive
						// during long files.
						Application.DoEvents();
					}
				}
			}
			catch (Exception ex)
			{
				MxLogger.LogError(MxLogger.LogCategory.TimePunchImport, "Exception occurred reading data from TimePunchImport file: {0} Error: {1}", timePunchFile.FullName, ex.ToString());
				throw;
			}

			// This call sits outside the try, so service exceptions are not logged here and reach
			// Process instead. A false return is only logged.
			if (!SalesMainService.Insert(timePunchRecords))
			{
				MxLogger.LogError(MxLogger.LogCategory.TimePunchImport, "TimePunchImport records were not saved while processing file: {0}.", timePunchFile.FullName);
			}
		}

		private static string GetPunchType(string punchItem)
		{
			string timePunchType = string.Empty;

			// Maps 1 to "S", 2 to "B", 3 to "K" and 4 to "E". Any other number gives an empty
			// string, and non-numeric text throws FormatException from int.Parse.
			if (int.Parse(punchItem) == 1)
			{
				timePunchType = "S";
			}
			if (int.Parse(punchItem) == 2)
			{
				timePunchType = "B";
			}
			if (int.Parse(punchItem) == 3)
			{
				timePunchType = "K";
			}
			if (int.Parse(punchItem) == 4)
			{
				timePunchType = "E";
			}

			return timePunchType;
		}

		private static int GetEmployeeNumber(string punchItem)
		{
			int employeeNumber = 0;
			// Longer values keep only their last four characters, so "0012345" gives "2345", which
			// parses to 2345. Values of four characters or fewer are parsed whole, so "07" gives
			// 7. Non-digits throw.
			if (4 < punchItem.Length)
			{
				employeeNumber = int.Parse(punchItem.Substring(punchItem.Length - 4));
			}
			else
			{
				employeeNumber = int.Parse(punchItem);
			}

			return employeeNumber;
		}
    }
}
