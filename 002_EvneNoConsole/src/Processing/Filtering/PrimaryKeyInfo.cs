/*
 * Caches the id and display text of every row in a lookup table, for list filters, and reloads
 * them once the list's expiration lapses. Callers either let it open its own DataHelper or pass
 * one in.
 */
using System;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering
{
  public class PrimaryKeyInfo
  {
    /// <summary>
    /// Validity periods handed to the two Expiration objects; their unit depends on Expiration.
    /// </summary>
    public const int ValidityTime = 20;
    public const int ListValidityTime = 10;

    private List<ListFilterItemValue> listOfValues = null;
    private Expiration expiration = new Expiration(ValidityTime);
    private Expiration listExpiration = new Expiration(ListValidityTime);

    public PrimaryKeyInfo(string primaryKeyColummn, string tableDefinition, string displayColumn)
    {
      this.PrimaryKeyColumn = primaryKeyColummn;
      this.TableDefinition = tableDefinition;
      this.DisplayColumn = displayColumn;
    }

    public string PrimaryKeyColumn { get; private set; }
    public string TableDefinition { get; private set; }
    public string DisplayColumn { get; private set; }
    public bool IsValid { get { return expiration.IsValid; } }
    /// <summary>
    /// A list found stale is also dropped, so the next read goes back to the database.
    /// </summary>
    private bool IsListValid()
    {
      if (listOfValues == null)
      {
        return false;
      }

      if (listExpiration.IsValid == false)
      {
        listOfValues = null;
        return false;
      }
      else
      {
        return true;
      }
    }

    /// <summary>
    /// Opens and disposes its own connection only when the cache must be reloaded.
    /// </summary>
    public List<ListFilterItemValue> GetListOfValues()
    {
      if (IsListValid() == true)
      {
        return listOfValues;
      }

      using (var db = new DataHelper())
      {
        UpdateListOfValues(db);
      }

      return listOfValues;
    }

    /// <summary>
    /// Same as above but uses the caller's connection, which it does not dispose.
    /// </summary>
    public List<ListFilterItemValue> GetListOfValues(DataHelper db)
    {
      if (IsListValid() == true)
      {
        return listOfValues;
      }

      UpdateListOfValues(db);

      return listOfValues;
    }

    private void UpdateListOfValues(DataHelper db)
    {
      // Without a display column the list cannot be built or ordered, so loading fails.
      if (string.IsNullOrEmpty(DisplayColumn))
      {
        throw new ApplicationException(string.Format("The primary key for table '{0}' is missing the display column definition.", TableDefinition));
      }

      var select = new SqlSelect(TableDefinition);
      select.AddField(DisplayColumn);
      select.AddField(PrimaryKeyColumn);
      // Ordered by display text, so callers get the values sorted by name.
      select.Order.Add(new SqlOrder(DisplayColumn));

      this.listOfValues = new List<ListFilterItemValue>();
      using (var reader = new RowReader(select, db))
      {
        while (reader.Read())
        {
          // Column 1 is the primary key and column 0 the display text, following the AddField
          // order above.
          this.listOfValues.Add(new ListFilterItemValue(reader.GetInt(1), reader.GetString(0)));
        }
      }

      // The expiration restarts only after a successful read, so a failed load leaves no list that
      // counts as valid.
      this.listExpiration.Refresh();
    }
  }
}
