/*
 * A list filter condition whose value is a list of ids drawn from its ListFilterItem's set.
 * Selected and Available split that set into the entries whose ids are in the value and the rest.
 * Each is computed lazily and cached until Value is assigned again, and GetSql turns the ids into
 * an IN or NOT IN condition.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering {
  [DataContract(Name = "List", Namespace = "http://www.evneno.com")]
  public class ListFilterCondition : FilterCondition<List<int>, ListConditionOperator> {
    private List<ListFilterItemValue> available;
    private List<ListFilterItemValue> selected;

    public ListFilterCondition() {
    }
    public ListFilterCondition(ListFilterItem item) : base(item) {
    }

    public List<ListFilterItemValue> Available {
      get {
        if (this.available == null) {
          this.available = new List<ListFilterItemValue>();
          var set = this.GetSet();
          if (this.Value.Count == 0) {
            this.available.AddRange(set);
          }
          else {
            // Selected holds instances taken from the same set, so Except removes exactly those.
            // With set ids 1, 2, 3 and Value [3, 5], Selected is 3, Available is 1 and 2, and the
            // unknown id 5 is ignored.
            this.available.AddRange(set.Except(this.Selected));
          }
        }
        return this.available;
      }
    }

    public List<ListFilterItemValue> Selected {
      get {
        if (this.selected == null) {
          var set = this.GetSet();
          if (this.Value.Count == 0) {
            this.selected = new List<ListFilterItemValue>();
          }
          else {
            this.selected = set.Where(item => this.Value.Contains(item.Id)).ToList();
          }
        }
        return this.selected;
      }
    }

    protected List<ListFilterItemValue> GetSet() {
      // Throws if Item is not a ListFilterItem.
      var item = this.Item as ListFilterItem;
      if (item == null) {
        throw new System.ApplicationException("The ListFilterItem type was expected.");
      }
      return item.Set;
    }

    public override bool HasValue {
      get { return this.Value != null && this.Value.Count > 0; }
    }

    public override string ToString() {
      return this.Selected.Join(", ", item => item.Name);
    }

    public override List<int> Value {
      get {
        // Never returns null. Changes made through the returned list do not reset the cached
        // Selected and Available lists; only assignment does.
        if (base.Value == null) {
          base.Value = new List<int>();
        }
        return base.Value;
      }
      set {
        this.available = this.selected = null;
        base.Value = value;
      }
    }

    public override ISqlWhereClause GetSql(string columnDefinition) {
      var operatorValue = SqlComparisonOperator.Equals;
      switch (this.Operator) {
        case ListConditionOperator.Contains:
          operatorValue = SqlComparisonOperator.In;
          break;
        case ListConditionOperator.DoesNotContain:
          operatorValue = SqlComparisonOperator.NotIn;
          break;
        default:
          // Only Contains and DoesNotContain are supported; any other operator throws.
          throw new System.ApplicationException("The list condition's operator value is invalid.");
      }
      return new SqlCondition(columnDefinition, operatorValue, ValueMode.Constant, this.Value);
    }

    public override IFilterCondition Clone() {
      return this.UpdateCopy(new ListFilterCondition());
    }
  }
}
