/*
 * Tracks one tree node that is being moved or copied under a new parent: its id, its old parent
 * and whether it is an endpoint. The state starts as Move or Copy. Skip changes Move to Remove and
 * any other state to Skip.
 */
namespace EvneNo.Console.Processing
{
	public class NodeChangeParentInfo
	{
		public NodeChangeParentInfo(int nodeId, int? oldParentId, bool isCopy, bool isEndpoint)
		{
			NodeId = nodeId;
			OldParentId = oldParentId;
			State = isCopy ? NodeChangeParentInfoState.Copy : NodeChangeParentInfoState.Move;
			IsEndpoint = isEndpoint;
		}

		public int NodeId { get; private set; }
		public int? OldParentId { get; private set; }
		public bool IsEndpoint { get; private set; }

		public NodeChangeParentInfoState State { get; set; }

		/// <summary>
		/// For example, Move becomes Remove and Copy becomes Skip. Calling it again on Remove gives
		/// Skip.
		/// </summary>
		public void Skip()
		{
			if (State == NodeChangeParentInfoState.Move)
				State = NodeChangeParentInfoState.Remove;
			else
				State = NodeChangeParentInfoState.Skip;
		}

		/// <summary>
		/// True only while the state is still Move or Copy, so it becomes false after Skip.
		/// </summary>
		public bool IsMoveOrCopy { get { return State == NodeChangeParentInfoState.Move || State == NodeChangeParentInfoState.Copy; } }
	}
}
