/*
 * Applies XPath-addressed value changes to an existing XML file as an MSBuild task. Execute checks
 * that the file exists and is writable, copies it to a backup, loads it, then walks the Changes
 * items. Each item's ItemSpec is an XPath and its NewValue metadata the text, passed through
 * ReplaceToken so date tokens become the current time. The file is saved only if at least one node
 * was found and set. Missing nodes produce warnings, not failure.
 */
using System;
using Microsoft.Build.Utilities;
using Microsoft.Build.Framework;
using System.Xml;
using System.IO;
using System.Text.RegularExpressions;

namespace Brinofen.MSBuild.Config
{
    /// <summary>
    /// The task for writing contents into an xml file 
    /// </summary>
    public class XmlWrite : Task
    {
        private const string RegExTokenCurrentDateTime = @"\@DateTime,([dDtTfFgGMmRrsuUYy])";
        /// <summary>
        /// Name of xml file which needs to be changed
        /// </summary>
        [Required]
        public string XmlFileName {set; get;}
        /// <summary>
        /// Xpath expressions that point to the nodes to change;
        /// the new value of each is given in its NewValue metadata
        /// </summary>
        [Required]
        public ITaskItem[] Changes { set; get; }

        /// <summary>
        /// Executes the task
        /// </summary>
        /// <returns>true if succeeded</returns>
        public override bool Execute()
        {
           

                FileInfo doc = new FileInfo(XmlFileName);

                if (!doc.Exists)
                {
                    Log.LogError("The xml file {0} does not exist.", XmlFileName);
                    return false;
                }
                if (doc.IsReadOnly)
                {
                    Log.LogError("Unable to write to {0}. Please change the file attribute", XmlFileName);
                    return false;
                }


                // The backup name is fixed, so each run overwrites the backup left by the previous
                // run.
                File.Copy(XmlFileName, XmlFileName + ".XmlWriteTaskBackup", true);
                XmlDocument xmlDoc = new XmlDocument();
                // With no resolver, external DTDs and entities referenced by the file are not
                // fetched while loading.
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(XmlFileName);
                Boolean changesMade = false;
                String path;
                String newValue;
                foreach (ITaskItem entry in Changes)
                {
                    path = entry.ItemSpec;
                    // Missing NewValue metadata comes back as an empty string, so the node is set
                    // to empty text.
                    newValue = ReplaceToken(entry.GetMetadata("NewValue"));
                    // Items with an empty ItemSpec are skipped without a warning.
                    if (path != String.Empty)
                    {
                        // Only the first node the XPath selects is changed; further matches keep
                        // their old values.
                        XmlNode value = xmlDoc.SelectSingleNode(path);
                        if (value != null)
                        {
                            value.Value = newValue;
                            Log.LogMessage("Set the value of path {0} to {1}", path, newValue);
                            changesMade = true;
                        }
                        else
                        {
                            Log.LogWarning("Could not find node in path {0}", path);
                        }
                    }
                }
                // Saving only when something changed leaves the file untouched when every path
                // missed.
                if (changesMade)
                {
                    xmlDoc.Save(XmlFileName);
                    Log.LogMessage("Changes to the {0} has been saved.", XmlFileName);
                }
                else
                {
                    Log.LogMessage("No changes made to {0}.", XmlFileName);
                }



         // Returns true even when some paths matched nothing, since those only log warnings.
         return true;
        }

        private String ReplaceToken(String token)
        {
            String temp = token;

            Match match = Regex.Match(token, RegExTokenCurrentDateTime);
            if (match.Success)
            {
                temp = Regex.Replace(token, RegExTokenCurrentDateTime, DateTime.Now.ToString(match.Groups[1].Value));
            }

            return temp;
        }
    }
}
