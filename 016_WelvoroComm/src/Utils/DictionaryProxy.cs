using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml.Serialization;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Helper class for serialising generic dictionaries. T types objects must
    /// both have a default constructor.
    /// </summary>
    /// <typeparam name="K">The key type</typeparam>
    /// <typeparam name="V">The value type</typeparam>
    public class DictionaryProxy<K, V>
    {
        /// <summary>
        /// The default DictionaryProxy constructor.
        /// </summary>
        public DictionaryProxy()
        {
        }

        /// <summary>
        /// The constructor used to parse the original dictionary into the
        /// ITEMS property.
        /// </summary>
        /// <param name="original">The actual dictionary value to serialise.</param>
        public DictionaryProxy(IDictionary<K, V> original)
        {
            // While Original is set, KeysAndValues is rebuilt from it on every read.
            Original = original;
        }

        /// <summary>
        /// The actual dictionary value to serialise.
        /// </summary>
        [XmlIgnore()]
        public IDictionary<K, V> Original { get; set; }

        /// <summary>
        /// The Name/Value pairs contained in the dictionary.
        /// </summary>
        [XmlElement()]
        public Collection<KeyAndValue> KeysAndValues
        {
            // With no Original, the stored list is returned as is, which is how items filled in by
            // XmlSerializer during deserialisation survive to ToDictionary.
            get
            {
                if (this._list == null)
                {
                    this._list = new Collection<KeyAndValue>();
                }
                if (this.Original == null)
                {
                    return this._list;
                }
                //when generating list from original dictionary,
                //previous list should be cleared.
                this._list.Clear();
                foreach (var item in this.Original)
                {
                    this._list.Add(
                        new KeyAndValue
                        {
                            Key = item.Key,
                            Value = item.Value
                        });
                }
                return this._list;
            }
        }
        private Collection<KeyAndValue> _list;

        /// <summary>
        /// Converts the serialisable ITEMS temporary component into a generic
        /// dictionary for the caller.
        /// </summary>
        /// <returns >A generic dictionary representation of the class.</returns>
        public Dictionary<K, V> ToDictionary()
        {
            //Uses ToDictionary function from System.Linq namespace
            return KeysAndValues.ToDictionary(
                                    key => key.Key,
                                    value => value.Value);
        }

        /// <summary>
        /// A nested class - only used to allow for any type of object to be
        /// used in a dictionary.
        /// </summary>
        public class KeyAndValue
        {
            /// <summary>
            /// The dictionary Key
            /// </summary>
            public K Key { get; set; }

            /// <summary>
            /// The dictionary Value
            /// </summary>
            public V Value { get; set; }
        }
    }
}
