using System.Configuration;
using System.Linq;

namespace Brinofen.Configuration.WorkManager
{
    /// <summary>
    /// Batch size and thread count per job: &lt;workManagerConfigurationSection&gt;&lt;workSettings&gt;
    /// &lt;add name="Job" minimumCount="0" batchSize="10" threads="4"/&gt;&lt;/workSettings&gt;.
    /// A job may have several entries; the one with the largest minimumCount the work reaches wins.
    /// </summary>
    public class WorkManagerConfigurationSection : ConfigurationSection
    {
        [ConfigurationProperty("workSettings")]
        [ConfigurationCollection(typeof(WorkSettingConfigurationElement))]
        public WorkSettingConfigurationElementCollection WorkSettings
        {
            get { return (WorkSettingConfigurationElementCollection)this["workSettings"]; }
        }

        /// <summary>
        /// The settings for the named job and the number of ids it works on; null when none fits.
        /// </summary>
        public WorkSettingConfigurationElement FindWorkSetting(string name, int count)
        {
            return WorkSettings.Cast<WorkSettingConfigurationElement>()
                .Where(s => s.Name == name && s.MinimumCount <= count)
                .OrderByDescending(s => s.MinimumCount)
                .FirstOrDefault();
        }
    }

    public class WorkSettingConfigurationElement : ConfigurationElement
    {
        [ConfigurationProperty("name", IsRequired = true)]
        public string Name
        {
            get { return (string)this["name"]; }
        }

        [ConfigurationProperty("minimumCount", DefaultValue = 0)]
        public int MinimumCount
        {
            get { return (int)this["minimumCount"]; }
        }

        [ConfigurationProperty("batchSize", IsRequired = true)]
        public int BatchSize
        {
            get { return (int)this["batchSize"]; }
        }

        [ConfigurationProperty("threads", DefaultValue = 1)]
        public int Threads
        {
            get { return (int)this["threads"]; }
        }
    }

    public class WorkSettingConfigurationElementCollection : ConfigurationElementCollection
    {
        protected override ConfigurationElement CreateNewElement()
        {
            return new WorkSettingConfigurationElement();
        }

        protected override object GetElementKey(ConfigurationElement element)
        {
            var setting = (WorkSettingConfigurationElement)element;
            return setting.Name + "/" + setting.MinimumCount;
        }
    }
}
