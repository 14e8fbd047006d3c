/*
 * Marks a property as depending on other named properties; EntityBase reads DependsOn so it can
 * also announce the marked property when one of those changes.
 */
using System;
using System.Collections.ObjectModel;

namespace Brinofen.Common.Domain
{
    [AttributeUsage(AttributeTargets.Property, Inherited = false, AllowMultiple = false)]
    public class DependsOnAttribute : Attribute
    {
        public string PropertyName { get; set; }

        public Collection<string> DependsOn { get; set; }

        public DependsOnAttribute()
        {
        }

        public DependsOnAttribute(params string[] dependsOn)
        {
            // An explicit null array leaves DependsOn null, as the parameterless constructor does.
            if (dependsOn == null)
                return;

            DependsOn = new Collection<string>();
            foreach (string item in dependsOn)
                DependsOn.Add(item);
        }
    }
}
