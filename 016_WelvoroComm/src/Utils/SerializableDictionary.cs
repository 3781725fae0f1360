/*
 * Writes dictionary entries as XML for XmlSerializer and keeps the Dictionary serialization
 * constructor for runtime formatters. WriteXml emits one Item per entry with Key and Value
 * children, each filled by an XmlSerializer for its type, and ReadXml walks the same layout back,
 * starting on the enclosing element.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// A Dictionary that can be written both by XmlSerializer through IXmlSerializable (Item
    /// elements holding a Key and a Value) and by runtime formatters through ISerializable.
    /// </summary>
    [Serializable()]
    public class SerializableDictionary<TKey, TVal> : Dictionary<TKey, TVal>, IXmlSerializable
    {
        private const string ItemNodeName = "Item";
        private const string KeyNodeName = "Key";
        private const string ValueNodeName = "Value";

        public SerializableDictionary()
        { }

        public SerializableDictionary(IDictionary<TKey, TVal> dictionary) : base(dictionary)
        { }

        /// <summary>
        /// Runtime formatters rebuild a Dictionary subclass through this constructor.
        /// </summary>
        protected SerializableDictionary(SerializationInfo info, StreamingContext context) : base(info, context)
        { }

        public virtual void WriteXml(XmlWriter writer)
        {
            // Serializers are built on each call; every key and value is written as its own root
            // element inside Key or Value.
            XmlSerializer keySerializer = new XmlSerializer(typeof(TKey));
            XmlSerializer valueSerializer = new XmlSerializer(typeof(TVal));
            foreach (KeyValuePair<TKey, TVal> pair in this)
            {
                writer.WriteStartElement(ItemNodeName);
                writer.WriteStartElement(KeyNodeName);
                keySerializer.Serialize(writer, pair.Key);
                writer.WriteEndElement();
                writer.WriteStartElement(ValueNodeName);
                valueSerializer.Serialize(writer, pair.Value);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
        }

        public virtual void ReadXml(XmlReader reader)
        {
            // A self-closing wrapper element has no end tag, so it is consumed and the dictionary
            // is left unchanged.
            if (reader.IsEmptyElement)
            {
                reader.Read();
                return;
            }
            XmlSerializer keySerializer = new XmlSerializer(typeof(TKey));
            XmlSerializer valueSerializer = new XmlSerializer(typeof(TVal));
            // Steps past the wrapper's start tag and skips whitespace to the first Item or the
            // wrapper's end tag.
            reader.Read();
            reader.MoveToContent();
            while (reader.NodeType != XmlNodeType.EndElement)
            {
                reader.ReadStartElement(ItemNodeName);
                reader.ReadStartElement(KeyNodeName);
                TKey key = (TKey)keySerializer.Deserialize(reader);
                reader.ReadEndElement();
                reader.ReadStartElement(ValueNodeName);
                TVal value = (TVal)valueSerializer.Deserialize(reader);
                reader.ReadEndElement();
                reader.ReadEndElement();
                // Indexer assignment lets a repeated key overwrite instead of throwing; entries
                // present before the read are kept.
                this[key] = value;
                reader.MoveToContent();
            }
            // Consumes the wrapper's end tag so the caller resumes after it.
            reader.ReadEndElement();
        }

        public virtual XmlSchema GetSchema()
        {
            return null;
        }
    }
}
