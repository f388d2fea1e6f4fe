/*
 * Holds a filter as a tree of groups, each joining its own conditions and child groups with one
 * logical operator, and turns that tree into nested SQL conditions. Each traversal walks the tree
 * breadth-first with a queue instead of recursion. ProcessConditions is the shared walker. It
 * prunes valueless child groups and conditions, then passes each group's remaining conditions to a
 * callback, so ClearItems, SetItems and GetUsedColumns also prune the tree. GetCopy and GetSql
 * queue pairs, which keep each source group matched to its counterpart.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering
{
	/// <summary>
	/// Serialized names are Group for the type and Operator for the operator member; saved
	/// definitions are read back by these names.
	/// </summary>
	[DataContract(Name = "Group", Namespace = "http://www.evneno.com")]
	public class FilterGroup
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="FilterGroup"/> class.
		/// </summary>
		public FilterGroup()
			: this(SqlLogicalOperator.And)
		{}

		/// <summary>
		/// Initializes a new instance of the <see cref="FilterGroup"/> class.
		/// </summary>
		/// <param name="logicalOperator">The logical operator.</param>
		public FilterGroup(SqlLogicalOperator logicalOperator)
		{
			Groups = new List<FilterGroup>();
			Conditions = new List<IFilterCondition>();
			LogicalOperator = logicalOperator;
		}
		#endregion

		#region Groups property

		/// <summary>
		/// Gets the groups.
		/// </summary>
		/// <value>The groups.</value>
		[DataMember]
		public List<FilterGroup> Groups { get; private set; }
		#endregion

		#region Conditions property

		/// <summary>
		/// Gets the conditions.
		/// </summary>
		/// <value>The conditions.</value>
		[DataMember]
		public List<IFilterCondition> Conditions { get; private set; }
		#endregion

		#region LogicalOperator property

		/// <summary>
		/// Gets the logical operator.
		/// </summary>
		/// <value>The logical operator.</value>
		[DataMember(Name = "Operator")]
		public SqlLogicalOperator LogicalOperator { get; private set; }
		#endregion

		#region WhereClause property

		/// <summary>
		/// Determines whether after clean is valid.
		/// </summary>
		/// <returns>
		///     <c>true</c> if [is valid after cleanup]; otherwise, <c>false</c>.
		/// </returns>
		public bool IsValidAfterCleanUp()
		{
			// Cleanup changes this tree in place, so valueless conditions are gone for good once
			// this returns.
			Cleanup();

			// After cleanup every remaining condition has a value, and every remaining child group
			// has one somewhere below it, so true means something usable is left.
			return IsValid;
		}

		/// <summary>
		/// Gets a value indicating whether this instance is valid.
		/// </summary>
		/// <value><c>true</c> if this instance is valid; otherwise, <c>false</c>.</value>
		public bool IsValid { get { return Conditions.Count > 0 || Groups.Count > 0; } }

		/// <summary>
		/// Cleans up conditions and groups:
		///	Removes empty groups and groups without valuable conditions.
		/// </summary>
		public void Cleanup()
		{
			// With no action, the traversal only prunes.
			ProcessConditions(null);
		}

		/// <summary>
		/// Visits this group and every surviving descendant once, in breadth-first order.
		/// </summary>
		private void ProcessConditions(Action<List<IFilterCondition>> action)
		{
			FilterGroup group;
			Queue<FilterGroup> queue = new Queue<FilterGroup>();

			queue.Enqueue(this);
			do
			{
				group = queue.Dequeue();
				// Pruning happens before enqueueing, so removed subtrees are never visited.
				// HasValuableConditions searches the whole subtree, so a group whose only valued
				// condition is in a grandchild is kept.
				group.Groups.RemoveAll(delegate(FilterGroup theGroup) { return !HasValuableConditions(theGroup); });
				group.Groups.ForEach(delegate(FilterGroup theGroup) { queue.Enqueue(theGroup); });

				// The root is never removed, only emptied, because pruning of a group happens when
				// its parent is processed.
				group.Conditions.RemoveAll(delegate(IFilterCondition condition) { return !condition.HasValue; });

				// The action sees each group's conditions after they have been pruned.
				if (action != null)
					action(group.Conditions);

			} while (queue.Count > 0);
		}

		/// <summary>
		/// Recurses through every nested group until it finds a condition with a value.
		/// </summary>
		private static bool HasValuableConditions(FilterGroup group)
		{
			return group.Conditions.Exists(delegate(IFilterCondition condition) { return condition.HasValue; })
				|| group.Groups.Exists(HasValuableConditions);
		}

		/// <summary>
		/// Clears the items.
		/// </summary>
		public void ClearItems()
		{
			ProcessConditions(delegate(List<IFilterCondition> conditions)
			                                  	{
			                                  		conditions.ForEach(delegate(IFilterCondition item) { item.Item = null; });
			                                  	});
		}

		/// <summary>
		/// Sets the condition items.
		/// </summary>
		/// <param name="config">The config.</param>
		public void SetItems(List<FilterItem> config)
		{
			ProcessConditions(delegate(List<IFilterCondition> conditions)
			                                  	{
			                                  		conditions.ForEach(delegate(IFilterCondition condition)
			                                  		{
			                                  			// Only conditions without an item look one up, so
			                                  			// items that are already set are kept. Find returns
			                                  			// null when no FilterItem has that Id.
			                                  			if (condition.Item == null)
			                                  				condition.Item = config.Find(delegate(FilterItem item) {return item.Id
		                                  				                                             == condition.Id;});
			                                  		});

			                                  		// Conditions whose Id matched nothing are dropped. A
			                                  		// group emptied here stays in the tree until a later
			                                  		// traversal prunes it from its parent.
			                                  		conditions.RemoveAll(delegate(IFilterCondition condition) { return condition.Item == null; });
			                                  	});
		}
		#endregion

		/// <summary>
		/// Gets the copy.
		/// </summary>
		/// <returns></returns>
		public FilterGroup GetCopy()
		{
			// Each queued pair joins an original group with an empty copy already attached to its
			// parent copy, so the copy is built with the same shape, level by level.
			Queue<Pair<FilterGroup, FilterGroup>> queue = new Queue<Pair<FilterGroup, FilterGroup>>();
			FilterGroup result = new FilterGroup();
			queue.Enqueue(new Pair<FilterGroup, FilterGroup>(this, result));

			Pair<FilterGroup, FilterGroup> pair;
			FilterGroup original;

			do
			{
				pair = queue.Dequeue();
				original = pair.First;
				FilterGroup copy = pair.Second;

				copy.LogicalOperator = original.LogicalOperator;
				// Conditions are added through Clone rather than as the same instances.
				original.Conditions.ForEach(delegate(IFilterCondition condition) {copy.Conditions.Add(condition.Clone());});
				original.Groups.ForEach(delegate(FilterGroup group)
				                        	{
				                        		FilterGroup childCopy = new FilterGroup();
				                        		copy.Groups.Add(childCopy);
				                        		queue.Enqueue(new Pair<FilterGroup, FilterGroup>(group, childCopy));
				                        	});

			} while (queue.Count > 0);

			return result;
		}

		/// <summary>
		/// Gets the used columns.
		/// </summary>
		/// <returns></returns>
		public List<int> GetUsedColumns()
		{
			// Ids are collected once each, in breadth-first order. Collecting them also prunes
			// this filter.
			List<int> ret = new List<int>();

			ProcessConditions(delegate(List<IFilterCondition> conditions)
			                                  	{
			                                  		conditions.ForEach(delegate(IFilterCondition condition)
			                                  		{
			                                  			if (!ret.Contains(condition.GetValidId()))
			                                  				ret.Add(condition.GetValidId());
			                                  		});
			                                  	});

			return ret;
		}

		/// <summary>
		/// Gets the SQL.
		/// </summary>
		/// <param name="columnsDefinitions">The columns definitions.</param>
		/// <param name="processor">The processor.</param>
		/// <returns></returns>
		public SqlConditions GetSql(Dictionary<int, string> columnsDefinitions, FilterGroupSqlProcessor processor)
		{
			// The result uses the root's operator. When cleanup leaves nothing, this empty
			// container is returned.
			SqlConditions ret = new SqlConditions(LogicalOperator);
			if (!IsValidAfterCleanUp())
				return ret;

			Queue<Pair<FilterGroup, SqlConditions>> queue = new Queue<Pair<FilterGroup, SqlConditions>>();
			queue.Enqueue(new Pair<FilterGroup, SqlConditions>(this, ret));

			Pair<FilterGroup, SqlConditions> cur;
			FilterGroup group;

			do
			{
				cur = queue.Dequeue();
				group = cur.First;
				SqlConditions currentConditions = cur.Second;

				group.Conditions.ForEach(delegate(IFilterCondition condition)
				                                		{
				                                			// The dictionary indexer throws KeyNotFoundException
				                                			// for an id with no column definition.
				                                			// columnsDefinitions must therefore cover every id
				                                			// that GetUsedColumns would return.
				                                			ISqlWhereClause condSql =
				                                				condition.GetSql(columnsDefinitions[condition.GetValidId()]);

				                                			// The processor may rewrite a clause, or return null
				                                			// to drop it.
				                                			if (processor != null)
				                                				condSql = processor(condition, condSql);

				                                			if (condSql != null)
				                                				currentConditions.Add(condSql);
				                                		});

				group.Groups.ForEach(delegate(FilterGroup subGroup)
				                                {
				                                	// Each subgroup's container is attached to its
				                                	// parent now and filled when it is dequeued. For
				                                	// example, a root And holding condition A and an Or
				                                	// subgroup with B and C nests as And(A, Or(B, C)).
				                                	SqlConditions newConditions = new SqlConditions(subGroup.LogicalOperator);
				                                	currentConditions.Add(newConditions);
				                                	queue.Enqueue(new Pair<FilterGroup, SqlConditions>(subGroup, newConditions));
				                                });

			} while (queue.Count > 0);

			return ret;
		}
	}
}
