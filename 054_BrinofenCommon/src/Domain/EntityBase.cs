/*
 * Base for domain entities that gives value equality and change notification. ==, Equals and
 * GetHashCode compare the virtual Items dictionary and the runtime type name. OnPropertyChanged
 * marks the entity dirty, raises PropertyChanged, then raises it again for each property that
 * DependsOnAttribute ties to the changed one. That reverse map is built by reflection once per
 * type and kept in a static cache guarded by a lock.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Xml.Serialization;

namespace Brinofen.Common.Domain
{
    [Serializable]
    public class EntityBase : INotifyPropertyChanged
    {
        /// <summary>
        /// For each type, maps a property name to the properties that depend on it.
        /// </summary>
        [NonSerialized]
        private static Dictionary<Type, Dictionary<string, List<string>>> _propertyDependencies;
        private static readonly object _propertyDependenciesLock = new object();

        /// <summary>
        /// Not serialized, so a deserialized entity reports IsDirty as false; its event subscribers
        /// are likewise dropped.
        /// </summary>
        [NonSerialized]
        private bool _isDirty;

        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;

        [XmlIgnore]
        public bool IsDirty
        {
            get { return _isDirty; }
            private set { _isDirty = value; }
        }

        [XmlIgnore]
        public virtual Dictionary<string, object> Items
        {
            get { return null; }
        }

        #region .NET Framework 3.5 and Beyond
        public EntityBase()
        { }

        public EntityBase(IDictionary values)
        { }

        #endregion

        /// <summary>
        /// Entities are equal when both hold the same keys in Items, each with equal values, and the
        /// full type names match. Two nulls count as equal. The casts to object make the null
        /// checks compare references, so they never re-enter this operator.
        /// </summary>
        public static bool operator ==(EntityBase a, EntityBase b)
        {
            // If both are null, return true.
            if ((object)a == null && (object)b == null)
            {
                return true;
            }

            // If one is null, but not both, return false.
            if ((object)a == null || (object)b == null)
            {
                return false;
            }

            // If either side's Items is null, the item checks are skipped and only the type names
            // below decide.
            if (a.Items != null && b.Items != null)
            {
                // The key sets must match: same count, and every key of a present in b.
                if (a.Items.Count != b.Items.Count)
                {
                    return false;
                }
                foreach (string key in a.Items.Keys)
                {
                    if (!b.Items.ContainsKey(key))
                    {
                        return false;
                    }
                    // Two null values for a key match; otherwise both must be non-null and Equals
                    // must agree, e.g. boxed 5 and 5.
                    if (a.Items[key] != null || b.Items[key] != null)
                    {
                        if (a.Items[key] == null)
                        {
                            return false;
                        }

                        if (b.Items[key] == null)
                        {
                            return false;
                        }

                        if (a.Items[key].Equals(b.Items[key]) == false)
                        {
                            return false;
                        }
                    }
                }
            }

            // Compared by full name, so a base and a derived instance with identical Items are
            // unequal.
            if (a.GetType().FullName != b.GetType().FullName)
            {
                return false;
            }
            return true;
        }

        public static bool operator !=(EntityBase a, EntityBase b)
        {
            return !(a == b);
        }

        protected static Dictionary<string, List<string>> PropertyDependencies(Type type)
        {
            lock (_propertyDependenciesLock)
            {
                if (_propertyDependencies == null)
                    _propertyDependencies = new Dictionary<Type, Dictionary<string, List<string>>>();
                if (!_propertyDependencies.ContainsKey(type))
                    SetupPropertyDependencies(type);
                return _propertyDependencies[type];
            }
        }

        /// <summary>
        /// Hashes a string of each key-value pair plus the type name: Items {Id: 5} on type
        /// Shop.Order hashes "Id-5Shop.Order". With null Items it uses the reference hash.
        /// </summary>
        public override int GetHashCode()
        {
            if (Items != null)
            {
                var itemHashCode = new System.Text.StringBuilder();
                foreach (var item in Items)
                {
                    itemHashCode.AppendFormat("{0}-{1}", item.Key, item.Value);
                }

                itemHashCode.Append(GetType().FullName.ToString());
                return itemHashCode.ToString().GetHashCode();
            }
            else
                return base.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            EntityBase otherEntity = obj as EntityBase;
            // This comparison uses the overloaded operator, which here yields true only when
            // otherEntity is null, so a null or non-entity argument returns false.
            if (otherEntity == null)
                return false;
            return this == otherEntity;
        }

        #region NET_VERSION_GREATER_THAN_2_0
        private static void SetupPropertyDependencies(System.Type type)
        {
            var dependencies = new Dictionary<string, List<string>>();
            // The table is stored before reflection fills it, so PropertyDependencies can index
            // the type straight after this call.
            _propertyDependencies[type] = dependencies;

            PropertyInfo[] propertyInfo = type.GetProperties(BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static);

            foreach (var info in propertyInfo)
            {
                var attributes = info.GetCustomAttributes(typeof(DependsOnAttribute), true);
                if (attributes.Length > 0)
                {
                    // The table is inverted: Total marked [DependsOn("Price", "Qty")] gives Price
                    // -> [Total] and Qty -> [Total].
                    var properties = (attributes[0] as DependsOnAttribute).DependsOn;

                    foreach (var property in properties)
                    {
                        if (!dependencies.ContainsKey(property))
                            dependencies.Add(property, new List<string>());
                        dependencies[property].Add(info.Name);
                    }
                }
            }
        }
        #endregion

        protected virtual void OnPropertyChanged(string propertyName)
        {
            // IsDirty is set even with no subscribers; the dependency lookup runs only when
            // someone listens.
            IsDirty = true;
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
                if (PropertyDependencies(GetType()).ContainsKey(propertyName))
                {
                    // Only one level deep: properties depending on Total are not announced when
                    // Total changes because Price did.
                    foreach (var property in PropertyDependencies(GetType())[propertyName])
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs(property));
                    }
                }
            }
        }
    }
}
