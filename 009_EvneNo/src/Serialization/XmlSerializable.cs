namespace EvneNo.Serialization
{
    /// <summary>
    /// Base of the objects stored as XML. Each derived class reads itself back with a static
    /// FromXmlString that calls Serializer.Deserialize.
    /// </summary>
    public abstract class XmlSerializable
    {
        /// <summary>
        /// The object as XML.
        /// </summary>
        public string ToXmlString()
        {
            return Serializer.Serialize(this);
        }
    }
}
