/*
 * Keeps filter groups per session in a dictionary under the Filters key, and one
 * PrimaryKeyInfoList per application in the ASP.NET cache; both need HttpContext.Current.
 */
using System.Collections.Generic;
using System.Web;
using System.Web.SessionState;
using EvneNo.Console.Processing.Filtering;

namespace EvneNo.Console.Web {
  public static class FiltersCache {

    public static FilterGroup GetFilter(string filterId) {
      if (string.IsNullOrEmpty(filterId)) {
        return null;
      }
      var dict = HttpContext.Current.Session["Filters"] as Dictionary<string, FilterGroup>;
      if (dict == null) {
        return null;
      }
      FilterGroup filter;
      if (!dict.TryGetValue(filterId, out filter)) {
        return null;
      }
      // Returns a copy, so callers can change it without altering the stored filter.
      return filter.GetCopy();
    }

    public static void SetFilter(string filterId, FilterGroup filter) {
      if (string.IsNullOrEmpty(filterId)) {
        throw new System.ArgumentException("filterId is null or empty.", "filterId");
      }
      var session = HttpContext.Current.Session;
      var dict = session["Filters"] as Dictionary<string, FilterGroup>;
      // A null or invalid filter removes any stored entry. A valid one has its items cleared and
      // is stored as the same instance the caller passed.
      if (filter == null || !filter.IsValid) {
        if (dict != null) {
          dict.Remove(filterId);
        }
      }
      else {
        filter.ClearItems();
        if (dict == null) {
          dict = new Dictionary<string, FilterGroup>();
          session["Filters"] = dict;
        }
        dict[filterId] = filter;
      }
    }

    public static PrimaryKeyInfoList GetPrimaryKeyInfoList() {
      var cache = HttpContext.Current.Cache;
      // Shared by all sessions; created on first use and created again if the cache has dropped
      // it.
      var list = cache["PrimaryKeyInfos"] as PrimaryKeyInfoList;
      if (list == null) {
        list = new PrimaryKeyInfoList();
        cache["PrimaryKeyInfos"] = list;
      }
      return list;
    } 

  }
}
