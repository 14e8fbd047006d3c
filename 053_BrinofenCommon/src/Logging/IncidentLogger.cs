/*
 * Writes incident reports to text files and emails them to recipients set up per category. Log
 * pairs a flat list of alternating names and values into a dictionary, then passes it with the
 * current stack trace to LogAsync. LogAsync queues the private Log overload on the thread pool.
 * That overload writes the report under TempReportFolder/incident-logs/<category> and then calls
 * SendNotification. Both public entry points first check that incident logging is enabled and that
 * the entity passes the filter. The try blocks send exceptions to the ILogger resolved from the
 * container.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Text;
using System.Threading;
using Brinofen.Configuration;
using Newtonsoft.Json;

namespace Brinofen.Common.Logging
{
    public class IncidentLogger
    {
        public static void Log(string category, long entityId, string entityDesc, params object[] vals)
        {
            if (!MxAppSettings.IncidentLoggingEnabled || EntityIsExcluded(entityId)) return;

            try
            {
                // this may appear weird but I'd rather do this than change the calling code
                Dictionary<string, object> vs = new Dictionary<string, object>();
                // The items are read as name, value, name, value: ("a", 1, "b", 2) becomes {a: 1,
                // b: 2}. A trailing name with no value is dropped. A repeated name makes Add
                // throw, and the catch below logs that exception.
                int i = 0;
                string s = "";
                foreach (object o in vals)
                {
                    i++;
                    if (i == 2)
                    {
                        vs.Add(s, o);
                        i = 0;
                    }
                    else
                    {
                        s = o.ToString();
                    }
                }
                // The stack trace is taken here on the calling thread, because the thread-pool
                // callback would have its own stack.
                LogAsync(category, entityId, entityDesc, Environment.StackTrace, vs);
            }
            catch (Exception ex)
            {
                IocContainer.Resolve<ILogger>().LogError(LogCategory.General, ex.ToString());
            }
            
        }

        private static bool EntityIsExcluded(long entityId)
        {
            // An empty filter excludes no entity. Otherwise, only ids listed in the
            // comma-separated setting pass. With "12,34", entity 34 is logged and entity 56 is
            // excluded. The entries are not trimmed, so "12, 34" does not match 34.
            var incidentLoggingEntityFilter = MxAppSettings.IncidentLoggingEntityFilter.Split(',');

            if (string.IsNullOrEmpty(MxAppSettings.IncidentLoggingEntityFilter) || incidentLoggingEntityFilter.Contains(entityId.ToString(CultureInfo.InvariantCulture)))
            {
                return false;
            }

            return true;
        }

        public static void LogAsync(string category, long entityId, string entityDesc, string stackTrace, Dictionary<string, object> vals)
        {
            // The checks are repeated because LogAsync is public and can be called directly.
            if (!MxAppSettings.IncidentLoggingEnabled || EntityIsExcluded(entityId)) return;
            // The lambda holds the same dictionary object, and the worker later removes and
            // replaces entries in it. Callers should therefore not reuse the dictionary after this
            // call.
            WaitCallback cb = new WaitCallback((x) => Log(category, entityId, entityDesc, stackTrace, vals));

            ThreadPool.QueueUserWorkItem(cb);
        }

        private static void Log(string category, long entityId, string entityDesc, string stackTrace, Dictionary<string, object> vals)
        {
            try
            {
                string folder = Path.Combine(MxAppSettings.TempReportFolder, "incident-logs\\" + category);
                if (!Directory.Exists(folder))
                {
                    Directory.CreateDirectory(folder);
                }
                // The name is entity-{id}-{desc}-{yyMMdd-HH-mm-ss}-{guid}.txt. The Guid keeps
                // names unique when one entity logs several times in the same second. If
                // entityDesc has characters that are invalid in a path, the write fails, and the
                // catch logs the failure.
                string file = Path.Combine(folder, string.Format("entity-{0}-{3}-{1:yyMMdd-HH-mm-ss}-{2}.txt", entityId, DateTime.Now, Guid.NewGuid(), entityDesc));
                StringBuilder sb = new StringBuilder();

                // Each section has the form "Name:", a line break, the value, and another line
                // break.
                sb.AppendFormat("{2}: {0}{1}{0}", "\r\n", stackTrace, "StackTrace");
                sb.AppendFormat("{2}: {0}{1}{0}", "\r\n", Environment.GetEnvironmentVariable("COMPUTERNAME"), "Machine");
                // CodeTrace is moved to the top of the report and removed, so the JSON loop below
                // does not repeat it.
                if (vals.ContainsKey("CodeTrace"))
                {
                    sb.AppendFormat("{2}: {0}{1}{0}", "\r\n", vals["CodeTrace"], "CodeTrace");
                    vals.Remove("CodeTrace");
                }

                // remove unnecessary large collections
                List<string> reduceKeys = new List<string>();
                // Keys are collected first, so the dictionary is not changed while its keys are
                // being enumerated.
                foreach (var o in vals.Keys)
                {
                    var f = vals[o] as System.Collections.IList;
                    if (f != null && f.Count > 50)
                    {
                        reduceKeys.Add(o);
                    }
                }
                foreach (string s in reduceKeys)
                {
                    // Only IList values longer than 50 are cut. The replacement is a lazy Take(50)
                    // sequence, which Json.NET later writes as an array of the first 50 items.
                    vals[s] = ((System.Collections.IList)(vals[s])).Cast<object>().Select(l => l).Take(50);
                    sb.AppendFormat("{2}: {0}{1}{0}", "\r\n", string.Format("Parameter '{0}' was truncated to 50 elements", s), "info");
                }
                foreach (var o in vals.Keys)
                {
                    // Each remaining value is written as JSON under its key name.
                    sb.AppendFormat("{2}: {0}{1}{0}", "\r\n", JsonConvert.SerializeObject(vals[o]), o);
                }

                File.WriteAllText(file, sb.ToString());
                File.SetAttributes(file, File.GetAttributes(file) | FileAttributes.Compressed);
                // The email body is the same text that was written to the file.
                SendNotification(entityDesc, category, sb.ToString());
            }
            catch (Exception ex)
            {
                IocContainer.Resolve<ILogger>().LogError(LogCategory.General, ex.ToString());
            }
        }

        private static void SendNotification(string entityDesc, string category, string contents)
        {
            // The setting holds '|'-separated entries of the form "category;recipients", and the
            // category is matched without regard to case. An entry that does not split into
            // exactly two parts is skipped. If several entries match, each one sends a separate
            // email.
            if (MxAppSettings.IncidentLoggingEmailNotification_KeyExists && !string.IsNullOrEmpty(MxAppSettings.IncidentLoggingEmailNotification))
            {
                var notifications = MxAppSettings.IncidentLoggingEmailNotification.Split('|');

                foreach (var notification in notifications)
                {
                    var notArr = notification.Split(';');

                    if (notArr.Length == 2 && notArr[0].ToLower() == category.ToLower())
                    {
                        var emailsToSendTo = notArr[1];

                        SendNotification(entityDesc, category, contents, emailsToSendTo);
                    }
                }
            }
        }

        private static void SendNotification(string entityDesc, string category, string contents, string emailsToSendTo)
        {
            SmtpClient client = new SmtpClient("localhost");
            // The sender address is built from the database name (InitialCatalog) in the
            // connection string.
            SqlConnectionStringBuilder scs = new SqlConnectionStringBuilder(MxAppSettings.ConnectionString);
            MailMessage message = new MailMessage
            {
                From = new MailAddress(string.Format("{0}-incident-notification@mailer.example", scs.InitialCatalog)),
                Body = contents,
                Subject = string.Format("Incident '{0}' occurred as store {1}", category, entityDesc)
            };
            // MailAddressCollection.Add accepts a comma-separated list, so one entry can name
            // several recipients.
            message.To.Add(emailsToSendTo);
            // With SendAsync, a send failure shows up only in this event, so it is logged here.
            client.SendCompleted += (sender, args) =>
            {
                if (args.Error != null)
                {
                    IocContainer.Resolve<ILogger>().LogError(LogCategory.General, args.Error.ToString());
                }
            };
            // SendAsync returns at once, and the category is passed as the user token for the
            // completion event.
            client.SendAsync(message, category);
        }
    }
}
