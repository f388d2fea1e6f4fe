/*
 * Serializable list entry under the ListValue data contract that pairs an integer Id with a
 * display Name; ToString shows the Name, while equality and hashing use only the Id.
 */
using System.Runtime.Serialization;

namespace EvneNo.Console.Processing.Filtering
{
    [DataContract(Name = "ListValue", Namespace = "http://www.evneno.com")]
    public class ListFilterItemValue
    {
        public ListFilterItemValue()
        {
        }

        public ListFilterItemValue(int id, string name)
        {
            Name = name;
            Id = id;
        }

        [DataMember]
        public string Name { get; private set; }

        [DataMember]
        public int Id { get; private set; }

        public override string ToString()
        {
            return Name;
        }

        public override bool Equals(object obj)
        {
            var item = obj as ListFilterItemValue;
            // Items with the same Id but different Names compare equal, e.g. (3, "A") equals (3,
            // "B").
            return item != null && item.Id == Id;
        }

        public override int GetHashCode()
        {
            return Id;
        }
    }
}
