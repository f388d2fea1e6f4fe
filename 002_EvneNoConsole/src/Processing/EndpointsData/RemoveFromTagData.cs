/*
 * Read-only pair of an id and its parent id, both fixed when the object is built.
 */
namespace EvneNo.Console.Processing.EndpointsData
{
    public class RemoveFromTagData
    {
        public RemoveFromTagData(int id, int parentId)
        {
            Id = id;
            ParentId = parentId;
        }

        public int Id { get; private set; }

        public int ParentId { get; private set; }
    }
}
