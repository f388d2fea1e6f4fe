using System;
using System.Globalization;
using System.IO;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace EvneNo.Serialization
{
    /// <summary>
    /// Reads and writes objects as XML through the XmlSerializer.
    /// </summary>
    public static class Serializer
    {
        /// <summary>
        /// Writes the object as an XML fragment: no declaration, no namespaces.
        /// </summary>
        public static string Serialize(object value)
        {
            var namespaces = new XmlSerializerNamespaces();
            namespaces.Add(string.Empty, string.Empty);
            using (var writer = new StringWriter(CultureInfo.InvariantCulture))
            {
                using (var xmlWriter = XmlWriter.Create(writer, new XmlWriterSettings { OmitXmlDeclaration = true }))
                {
                    new XmlSerializer(value.GetType()).Serialize(xmlWriter, value, namespaces);
                }
                return writer.ToString();
            }
        }

        /// <summary>
        /// Reads the object; null when the string is empty or does not hold a valid object.
        /// </summary>
        public static T Deserialize<T>(string xml) where T : class
        {
            if (string.IsNullOrEmpty(xml))
            {
                return null;
            }
            using (var reader = new StringReader(xml))
            {
                return Deserialize<T>(XmlReader.Create(reader));
            }
        }

        /// <summary>
        /// Reads the object; null when the document does not hold a valid object.
        /// </summary>
        public static T Deserialize<T>(XDocument document) where T : class
        {
            if (document == null)
            {
                return null;
            }
            return Deserialize<T>(document.CreateReader());
        }

        static T Deserialize<T>(XmlReader reader) where T : class
        {
            using (reader)
            {
                try
                {
                    return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
                }
                catch (InvalidOperationException)
                {
                    // malformed XML, another root or a value the object refuses
                    return null;
                }
            }
        }
    }
}
