/*
 * Marks a property, once and not inherited, with the names of other properties it depends on; the
 * constructor copies those names into the DependsOn collection.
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

        public DependsOnAttribute(params string[] dependsOn)
        {
            // An explicit null array leaves DependsOn null, while an empty array gives an empty
            // collection.
            if (dependsOn == null)
                return;
            DependsOn = new Collection<string>();
            foreach (string s in dependsOn)
            {
                DependsOn.Add(s);
            }
        }
    }
}
