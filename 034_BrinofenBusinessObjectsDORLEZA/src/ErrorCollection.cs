/*
 * Holds a list of Error objects on top of ArrayList. The typed Add, Insert, Remove and indexer
 * cast to and from Error, while the inherited untyped ArrayList members can still be called.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
    [Serializable]
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    public class ErrorCollection : ArrayList
    {
        public Error Add(Error obj)
        {
            base.Add(obj);
            return obj;
        }
        public Error Add()
        {
            return Add(new Error());
        }
        public void Insert(int index, Error obj)
        {
            base.Insert(index, obj);
        }
        public void Remove(Error obj)
        {
            base.Remove(obj);
        }
        /// <summary>
        /// Hides ArrayList's object indexer. The getter's cast throws InvalidCastException if a
        /// non-Error entry was stored through an inherited ArrayList method.
        /// </summary>
        public new Error this[int index]
        {
            get
            {
                return (Error)base[index];
            }
            set
            {
                base[index] = value;
            }
        }
    }
}
