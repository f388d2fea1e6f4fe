/*
 * Holds one endpoint in the endpoint tree, adding its registration flag and current state to the
 * id and name kept by DataNode.
 */
using EvneNo.Server.Data.Processing;

namespace EvneNo.Console.Processing.EndpointsData
{
  /// <summary>
  /// Endpoint tree node
  /// </summary>
  public class EndpointTreeDataNode : DataNode
  {
    /// <summary>
    /// Both values are fixed here, since their setters are private.
    /// </summary>
    public EndpointTreeDataNode(int id, string name, bool registered, EndpointState state)
      : base(id, name)
    {
      this.Registered = registered;
      this.State = state;
    }

    public bool Registered { get; private set; }
    public EndpointState State { get; private set; }
  }
}
