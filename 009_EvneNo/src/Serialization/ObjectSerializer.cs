/*
 * Wraps DataContractSerializer to turn objects into byte arrays and back, and in the derived class
 * into UTF-8 XML text. Each instance creates its serializer once, on first use, through the
 * virtual CreateSerializer, which XmlDataContractSerializer overrides to pass its known types. The
 * derived Read and Write methods add only the UTF-8 conversion.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;

namespace EvneNo
{
    /// <summary>
    /// Serializes objects to bytes with a data contract serializer that derived classes may choose.
    /// </summary>
    public class ObjectSerializer<T> where T : class
    {
        private XmlObjectSerializer serializer;

        protected virtual XmlObjectSerializer CreateSerializer()
        {
            return CreateDefaultSerializer(null);
        }

        protected static XmlObjectSerializer CreateDefaultSerializer(IEnumerable<Type> knownTypes)
        {
            return new DataContractSerializer(typeof(T), knownTypes);
        }

        private XmlObjectSerializer Serializer
        {
            // The serializer is created on first use rather than in the constructor, so the
            // virtual CreateSerializer runs after a derived constructor has set its fields.
            get { return serializer ?? (serializer = CreateSerializer()); }
        }

        public byte[] Serialize(T value)
        {
            using (var ms = new MemoryStream())
            {
                Serializer.WriteObject(ms, value);
                return ms.ToArray();
            }
        }

        public T Deserialize(byte[] data)
        {
            // An empty array stands for null, so Deserialize returns null without calling the
            // serializer.
            if (data.Length == 0)
                return null;
            using (var ms = new MemoryStream(data))
                return (T)Serializer.ReadObject(ms);
        }
    }

    /// <summary>
    /// A data contract serializer to bytes and XML text, with known types.
    /// </summary>
    public class XmlDataContractSerializer<T> : ObjectSerializer<T> where T : class
    {
        /// <summary>
        /// Null when the parameterless constructor is used, which gives no known types.
        /// </summary>
        private readonly IEnumerable<Type> knownTypes;

        public XmlDataContractSerializer()
        {
        }

        public XmlDataContractSerializer(IEnumerable<Type> knownTypes)
        {
            this.knownTypes = knownTypes;
        }

        protected override XmlObjectSerializer CreateSerializer()
        {
            return CreateDefaultSerializer(knownTypes);
        }

        public T Read(string xml)
        {
            return Deserialize(System.Text.Encoding.UTF8.GetBytes(xml));
        }

        public string Write(T value)
        {
            // Decodes the bytes as UTF-8, which is the encoding DataContractSerializer uses when
            // it writes to a stream.
            return System.Text.Encoding.UTF8.GetString(Serialize(value));
        }
    }
}
