/*
 * Dictionary types keyed by string that ignore case under the current culture, plus a key/value
 * holder class. BaseCollection and ClassCollection add a JSON string property built with
 * Newtonsoft. SerializableDictionary writes each entry as an outer element holding a key element
 * and a value element, and reads that same layout back, so the element names in ReadXml and
 * WriteXml must stay identical.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Xml;
using System.Xml.Serialization;
using App.Strings;

namespace OBRIVIA.Utilities.General
{
    [Serializable]
    public class BaseCollection : Dictionary<String, dynamic>
    {
        /// <summary>
        /// Because of this comparer, "Name" and "NAME" refer to the same entry.
        /// </summary>
        public BaseCollection() : base(StringComparer.CurrentCultureIgnoreCase)
        {


        }

        /// <summary>
        /// Copies every entry of d into the new collection, using the same case-insensitive
        /// comparer.
        /// </summary>
        public BaseCollection(BaseCollection d) : base(d, StringComparer.CurrentCultureIgnoreCase)
        { }

        /// <summary>
        /// Needed so the binary serialization implied by [Serializable] can rebuild the dictionary
        /// through ISerializable.
        /// </summary>
        protected BaseCollection(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        { }
        /// <summary>
        /// The object is serialized again on every read of this property, so the result always
        /// reflects the current contents.
        /// </summary>
        public String ToJSon {get{ return JsonConvert.SerializeObject(this);}}
    }


    [Serializable]
    public class ClassCollection<T> : Dictionary<String, T>
    {
        public ClassCollection() : base(StringComparer.CurrentCultureIgnoreCase)
        {

        }

        protected ClassCollection(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        { }

        public String ToJSon { get { return JsonConvert.SerializeObject(this); } }

    }


    [XmlRoot("dictionary")]
    public class SerializableDictionary<TValue>
: Dictionary<string, TValue>, IXmlSerializable
    {
        public SerializableDictionary(StringComparer comparer) : base(comparer)
        {

        }
        public System.Xml.Schema.XmlSchema GetSchema()
        {
            // IXmlSerializable allows null here when no schema is supplied.
            return null;
        }

        public void ReadXml(System.Xml.XmlReader reader)
        {
            XmlSerializer keySerializer = new XmlSerializer(typeof(string));
            XmlSerializer valueSerializer = new XmlSerializer(typeof(TValue));

            // This must be read before Read(), because Read() moves past the element; a
            // self-closing element has no end tag, so the method returns without calling
            // ReadEndElement.
            bool wasEmpty = reader.IsEmptyElement;
            reader.Read();

            if (wasEmpty)
                return;

            // Each pass consumes one whole entry, until the wrapper's closing tag is reached.
            while (reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                reader.ReadStartElement(StringTable.GetString157());
                reader.ReadStartElement(StringTable.GetString158());
                var key = Convert.ToString(keySerializer.Deserialize(reader));
                reader.ReadEndElement();

                reader.ReadStartElement(StringTable.GetString159());
                TValue value = (TValue)valueSerializer.Deserialize(reader);
                reader.ReadEndElement();

                // Add throws if a key is already present, counting keys that differ only in letter
                // case.
                this.Add(key, value);

                reader.ReadEndElement();

                // Skips whitespace between entries so the NodeType check above sees the next
                // element.
                reader.MoveToContent();
            }

            // Consumes the closing tag of the wrapper element.
            reader.ReadEndElement();
        }

        public void WriteXml(System.Xml.XmlWriter writer)
        {
            XmlSerializer keySerializer = new XmlSerializer(typeof(string));
            XmlSerializer valueSerializer = new XmlSerializer(typeof(TValue));

            foreach (var key in this.Keys)
            {
                writer.WriteStartElement(StringTable.GetString157());
                writer.WriteStartElement(StringTable.GetString158());
                keySerializer.Serialize(writer, key);
                writer.WriteEndElement();

                writer.WriteStartElement(StringTable.GetString159());

                TValue value = this[key];
                // For null or DBNull values, an empty value element is written.
                if (value != null && !value.Equals(DBNull.Value))
                {
                    valueSerializer.Serialize(writer, value);
                }
                writer.WriteEndElement();

                writer.WriteEndElement();
            }
        }
    }

    public class KeyValuePairs
    {
        private string __Key;
        private object __Value;
        public string Key
        {
            get
            {
                return __Key;
            }
            set
            {
                __Key = value;
            }
        }
        /// <summary>
        /// Stops model binding from turning an empty string into null.
        /// </summary>
        [System.ComponentModel.DataAnnotations.DisplayFormat(ConvertEmptyStringToNull = false)]
        public object Value
        {
            get
            {
                return __Value;
            }
            set
            {
                __Value = value;
            }
        }
        public string StringValue()
        {
            // __Value must not be null, or GetType throws. When the runtime type name contains
            // either marker string, one substring of the text is replaced.
            if ((__Value.GetType().ToString().Contains(StringTable.GetString47()) | __Value.GetType().ToString().Contains(StringTable.GetString48())))
            {
                return __Value.ToString().Replace(StringTable.GetString14(), StringTable.GetString49());
            }
            else
            {
                return __Value.ToString();
            }

        }
        public KeyValuePairs()
        {

        }
        public KeyValuePairs(string aKey, object aValue)
        {
            __Key = aKey;
            __Value = aValue;
        }

    }
}
