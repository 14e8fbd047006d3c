/*
 * Holds a list of SOS_DATA items, serialized as repeated SOS_DATA elements directly under a
 * SOS_POLL_MESSAGE root. SOS_DATACollection narrows an ArrayList to that item type. The message
 * class forwards adding, indexing, counting, clearing, removal and enumeration to a collection it
 * creates on first use.
 */
using System;
using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.DORLEZA
{
    /// <summary>
    /// The inherited object-typed ArrayList members stay callable. The typed indexer casts, so an
    /// item of another type added through them throws InvalidCastException when read.
    /// </summary>
    [SerializableAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class SOS_DATACollection: System.Collections.ArrayList
    {
        /// <summary>
        /// Returns the same item so a caller can add it and keep working with it in one expression.
        /// </summary>
        public SOS_DATA Add(SOS_DATA obj)
        {
            base.Add(obj);
            return obj;
        }
        public SOS_DATA Add()
        {
            SOS_DATA item = new SOS_DATA();
            return this.Add(item);
        }
        public void Insert(int index, SOS_DATA obj)
        {
            base.Insert(index, obj);
        }
        public void Remove(SOS_DATA obj)
        {
            base.Remove(obj);
        }
        public new SOS_DATA this[int index]
        {
            get
            {
                return ((SOS_DATA)(base[index]));
            }
            set
            {
                base[index] = value;
            }
        }
    }

    [System.Xml.Serialization.XmlRootAttribute(ElementName="SOS_POLL_MESSAGE", IsNullable=false)]
    [Serializable]
    public class SOS_POLL_MESSAGE
    {
        /// <summary>
        /// Enumerates the lazily created collection, so an empty message yields no items and does
        /// not fail.
        /// </summary>
        [System.Runtime.InteropServices.DispId(-4)]
        public System.Collections.IEnumerator GetEnumerator()
        {
            return this.SOS_DATACollection.GetEnumerator();
        }
        public SOS_DATA Add(SOS_DATA obj)
        {
            return this.SOS_DATACollection.Add(obj);
        }

        [XmlIgnore]
        public SOS_DATACollection SOS_DATACollection
        {
            get
            {
                if ((this.__SOS_DATACollection == null))
                {
                    this.__SOS_DATACollection = new SOS_DATACollection();
                }
                return this.__SOS_DATACollection;
            }
            set
            {
                this.__SOS_DATACollection = value;
            }
        }

        [XmlIgnore]
        public SOS_DATA this[int index]
        {
            get
            {
                return this.SOS_DATACollection[index];
            }
        }

        [XmlIgnore]
        public int Count
        {
            get
            {
                return this.SOS_DATACollection.Count;
            }
        }

        public void Clear()
        {
            this.SOS_DATACollection.Clear();
        }
        /// <summary>
        /// Reads the item at index, then removes the first item equal to it. That is the same slot
        /// unless an equal item sits earlier: with [A, B, A], Remove(2) returns A but removes index
        /// 0, leaving [B, A]. An index out of range throws ArgumentOutOfRangeException.
        /// </summary>
        public SOS_DATA Remove(int index)
        {
            SOS_DATA current = this.SOS_DATACollection[index];
            this.SOS_DATACollection.Remove(current);
            return current;
        }

        /// <summary>
        /// The argument is typed object, so this reaches ArrayList.Remove(object), which does
        /// nothing when the item is absent.
        /// </summary>
        public void Remove(object obj)
        {
            this.SOS_DATACollection.Remove(obj);
        }

        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(SOS_DATA), ElementName="SOS_DATA", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public SOS_DATACollection __SOS_DATACollection;
    }
}
