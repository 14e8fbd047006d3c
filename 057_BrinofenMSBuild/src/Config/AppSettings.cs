/*
 * MSBuild task that rewrites values in the configuration/appSettings section of an XML config
 * file. Each item in Changes is matched by its item spec against the key attribute of each
 * setting. On a match, the item's NewValue metadata becomes the setting's value attribute, after
 * ReplaceToken expands any @DateTime token in it. A backup copy is written beside the file first,
 * and the file is saved only when at least one key matched.
 */
using System;
using System.IO;
using Microsoft.Build.Framework;
using Microsoft.Build.Utilities;
using System.Xml;
using System.Text.RegularExpressions;
namespace Brinofen.MSBuild.Config
{
    public class AppSettings : Task
    {
        internal const string MsgMissingConfigFile = "Config file not found: {0}";
        internal const string MsgKeyFound = "AppSettings key '{0}' was found.";
        internal const string MsgKeyValueChanged = "Value was changed to '{0}'.";
        internal const string RegExTokenCurrentDateTime = @"\@DateTime,([dDtTfFgGMmRrsuUYy])";
        internal const string MsgNoChanges = "No changes were made.";
        internal const string MsgChangesMade = "The file was updated successfully.";
        [Required]
        public string ConfigPath { get; set; }
        [Required]
        public ITaskItem[] Changes { get; set; }
        public override bool Execute()
        {
            bool success = false;
            // A missing file is the only case that returns false; keys that match nothing just
            // lead to the No changes message and still succeed.
            if (!File.Exists(this.ConfigPath))
            {
                this.Log.LogError(MsgMissingConfigFile, this.ConfigPath);
            }
            else
            {
                // Clears read-only and other attributes so that the Save below can overwrite the
                // file.
                File.SetAttributes(this.ConfigPath, FileAttributes.Normal);
                // The backup is overwritten on every run, so it holds the file only as it was
                // before this run.
                File.Copy(this.ConfigPath, this.ConfigPath + ".AppSettingsTaskBackup", true);
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.Load(this.ConfigPath);
                XmlNode appSettings = xmlDoc.SelectSingleNode("configuration/appSettings");
                bool changed = false;
                foreach (var app in this.Changes)
                {
                    foreach (XmlNode setting in appSettings.ChildNodes)
                    {
                        // Keys are compared exactly and case-sensitively; the break stops after
                        // the first matching setting, so a duplicate key later in the section
                        // keeps its old value.
                        if (setting.Attributes != null && setting.Attributes["key"] != null && setting.Attributes["key"].Value == app.ItemSpec)
                        {
                            this.Log.LogMessage(MsgKeyFound, app.ItemSpec);
                            setting.Attributes["value"].Value = this.ReplaceToken(app.GetMetadata("NewValue"));
                            this.Log.LogMessage(MsgKeyValueChanged, this.ReplaceToken(app.GetMetadata("NewValue")));
                            changed = true;
                            break;
                        }
                    }
                }
                if (changed)
                {
                    xmlDoc.Save(this.ConfigPath);
                    this.Log.LogMessage(MsgChangesMade);
                }
                else
                {
                    this.Log.LogMessage(MsgNoChanges);
                }
                success = true;
            }
            return success;
        }
        private string ReplaceToken(string token)
        {
            string result = token;
            Match match = Regex.Match(token, RegExTokenCurrentDateTime);
            if (match.Success)
            {
                // Every token in the string is replaced using the format letter of the first
                // match; e.g. 'a@DateTime,y b@DateTime,d' formats both tokens with 'y'.
                result = Regex.Replace(token, RegExTokenCurrentDateTime, DateTime.Now.ToString(match.Groups[1].Value));
            }
            return result;
        }
    }
}
