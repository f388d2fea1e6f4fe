/*
 * Collects the filter item types and, in a second array, those same item types followed by the
 * group and condition types.
 */
namespace EvneNo.Console.Processing.Filtering {
  public static class FilterSerializationInfo {

    private static System.Type[] CreateConditionTypes() {
      var list = new System.Collections.Generic.List<System.Type>();
      list.AddRange(ItemTypes);
      list.AddRange(new[] {
        typeof(FilterGroup),
        typeof(IntFilterCondition),
        typeof(StringFilterCondition),
        typeof(DateFilterCondition),
        typeof(ListFilterCondition),
      });
      return list.ToArray();
    }
    public static readonly System.Type[] ItemTypes = new[] {
      typeof(FilterItem),
      typeof(IntFilterItem),
      typeof(StringFilterItem),
      typeof(DateFilterItem),
      typeof(ListFilterItem),
      typeof(ListFilterItemValue),
    };

    /// <summary>
    /// Must stay declared after ItemTypes, because static fields initialize in text order and
    /// CreateConditionTypes would otherwise pass a null ItemTypes to AddRange, which throws.
    /// </summary>
    public static readonly System.Type[] ConditionTypes = CreateConditionTypes();
  }
}
