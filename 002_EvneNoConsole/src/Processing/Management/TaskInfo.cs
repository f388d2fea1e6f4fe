/*
 * Read-only record of a task's id, its policy id and the last recorded history state, all set
 * through the constructor.
 */
using System;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Console.Processing.Management {
    public class TaskInfo {

        public TaskInfo(Guid id, Guid policyId, TaskHistoryState lastState) {
            this.Id = id;
            this.PolicyId = policyId;
            this.LastState = lastState;
        }

        public Guid Id { get; private set; }
        public Guid PolicyId { get; private set; }
        public TaskHistoryState LastState { get; private set; }
    }
}
