// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): the data store. DataBind turns its DataSource into
// records (the reader's fields, else every property or column); a GET renders them as a table, a refresh answers them
// as JSON `data` with `total`; a save hands the posted changes to BeforeStoreChanged.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Web;
using System.Web.UI;
using Newtonsoft.Json.Linq;

namespace Coolite.Ext.Web
{
    public enum RecordFieldType
    {
        Auto,
        String,
        Int,
        Float,
        Boolean,
        Date
    }

    public class RecordField
    {
        public RecordField()
        {
        }

        public RecordField(string name)
        {
            this.Name = name;
        }

        public RecordField(string name, RecordFieldType type)
        {
            this.Name = name;
            this.Type = type;
        }

        public string Name { get; set; }

        public RecordFieldType Type { get; set; }

        public string DefaultValue { get; set; }
    }

    public class RecordFieldCollection : Collection<RecordField>
    {
    }

    public class JsonReader
    {
        public JsonReader()
        {
            this.Fields = new RecordFieldCollection();
        }

        public string ReaderID { get; set; }

        public RecordFieldCollection Fields { get; private set; }
    }

    public class ReaderCollection : Collection<JsonReader>
    {
    }

    public class DataSourceProxy
    {
    }

    public class ProxyCollection : Collection<DataSourceProxy>
    {
    }

    public enum SortDirection
    {
        Default,
        ASC,
        DESC
    }

    public class SortInfo
    {
        public SortInfo()
        {
        }

        public SortInfo(string field, SortDirection direction)
        {
            this.Field = field;
            this.Direction = direction;
        }

        public string Field { get; set; }

        public SortDirection Direction { get; set; }
    }

    public enum RefreshAfterSavingMode
    {
        None,
        Records,
        Auto,
        Always
    }

    /// <summary>A refresh: paging and sort as posted (start, limit, sort, dir) and the extra parameters.</summary>
    public class StoreRefreshDataEventArgs : EventArgs
    {
        public StoreRefreshDataEventArgs(int start, int limit, string sort, SortDirection dir, ParameterCollection parameters)
        {
            this.Start = start;
            this.Limit = limit;
            this.Sort = sort;
            this.Dir = dir;
            this.Parameters = parameters;
            this.TotalCount = -1;
        }

        public int Start { get; private set; }

        public int Limit { get; private set; }

        public string Sort { get; private set; }

        public SortDirection Dir { get; private set; }

        public ParameterCollection Parameters { get; private set; }

        /// <summary>The total number of records; left at -1, the number of records answered.</summary>
        public int TotalCount { get; set; }
    }

    public class ChangeRecords<T>
    {
        public ChangeRecords()
        {
            this.Updated = new List<T>();
            this.Deleted = new List<T>();
        }

        public List<T> Updated { get; private set; }

        public List<T> Deleted { get; private set; }
    }

    /// <summary>The posted changes: a JSON object {"Updated":[...], "Deleted":[...]}.</summary>
    public class StoreDataHandler
    {
        private readonly string json;

        public StoreDataHandler(string json)
        {
            this.json = json;
        }

        /// <summary>
        /// Only the "Updated" and "Deleted" properties are read, in any letter case, and each is
        /// converted to List&lt;T&gt;. Any other property, such as "Created" for new records, is
        /// dropped, unlike Coolite's ChangeRecords, which also has a Created list.
        /// </summary>
        public ChangeRecords<T> ObjectData<T>()
        {
            ChangeRecords<T> records = new ChangeRecords<T>();
            JObject changes = String.IsNullOrEmpty(this.json) ? new JObject() : JObject.Parse(this.json);
            foreach (JProperty property in changes.Properties())
            {
                List<T> list = property.Name.Equals("Updated", StringComparison.OrdinalIgnoreCase) ? records.Updated
                    : property.Name.Equals("Deleted", StringComparison.OrdinalIgnoreCase) ? records.Deleted : null;
                if (list != null)
                {
                    list.AddRange(property.Value.ToObject<List<T>>());
                }
            }
            return records;
        }
    }

    public class ConfirmationRecord
    {
        public ConfirmationRecord(string recordID)
        {
            this.RecordID = recordID;
        }

        public string RecordID { get; private set; }

        public bool Confirmed { get; private set; }

        public void ConfirmRecord()
        {
            this.Confirmed = true;
        }
    }

    /// <summary>The saved records by id; the answer's `data` lists them as {recordID, confirmed}.</summary>
    public class ConfirmationList : Dictionary<string, ConfirmationRecord>
    {
        public new ConfirmationRecord this[string recordID]
        {
            get
            {
                ConfirmationRecord record;
                if (!this.TryGetValue(recordID, out record))
                {
                    this.Add(recordID, record = new ConfirmationRecord(recordID));
                }
                return record;
            }
        }
    }

    public class BeforeStoreChangedEventArgs : EventArgs
    {
        public BeforeStoreChangedEventArgs(StoreDataHandler dataHandler, ParameterCollection parameters)
        {
            this.DataHandler = dataHandler;
            this.Parameters = parameters;
            this.ConfirmationList = new ConfirmationList();
        }

        public ConfirmationList ConfirmationList { get; private set; }

        public StoreDataHandler DataHandler { get; private set; }

        public ParameterCollection Parameters { get; private set; }

        public bool Cancel { get; set; }
    }

    public class Store : Observable
    {
        public delegate void AjaxRefreshDataEventHandler(object sender, StoreRefreshDataEventArgs e);

        public delegate void BeforeStoreChangedEventHandler(object sender, BeforeStoreChangedEventArgs e);

        private JArray records = new JArray();

        public Store()
        {
            this.Reader = new ReaderCollection();
            this.Proxy = new ProxyCollection();
            this.BaseParams = new ParameterCollection();
            this.AutoLoadParams = new ParameterCollection();
            this.WriteBaseParams = new ParameterCollection();
            this.AjaxEventConfig = new BaseAjaxEvent();
        }

        public event AjaxRefreshDataEventHandler RefreshData;

        public event BeforeStoreChangedEventHandler BeforeStoreChanged;

        public object DataSource { get; set; }

        public ReaderCollection Reader { get; private set; }

        public ProxyCollection Proxy { get; private set; }

        public ParameterCollection BaseParams { get; private set; }

        public ParameterCollection AutoLoadParams { get; private set; }

        public ParameterCollection WriteBaseParams { get; private set; }

        public BaseAjaxEvent AjaxEventConfig { get; private set; }

        /// <summary>
        /// SortInfo and GroupField are only stored, so records keep the DataSource order in the
        /// table and in loadData, whereas an Ext JS store with sortInfo sorts its records and with
        /// groupField groups them.
        /// </summary>
        public SortInfo SortInfo { get; set; }

        /// <summary>
        /// AutoLoad, AutoLoadParams and Proxy are never read, so records come only from DataBind.
        /// An Ext JS store with autoLoad calls its load method through its proxy right after it is
        /// created.
        /// </summary>
        public bool AutoLoad { get; set; }

        public string GroupField { get; set; }

        public bool IgnoreExtraFields { get; set; }

        public RefreshAfterSavingMode RefreshAfterSaving { get; set; }

        public bool RemoteGroup { get; set; }

        public bool RemoteSort { get; set; }

        public bool ShowWarningOnFailure { get; set; }

        public bool UseIdConfirmation { get; set; }

        private RecordFieldCollection Fields
        {
            get
            {
                if (this.Reader.Count == 0)
                {
                    this.Reader.Add(new JsonReader());
                }
                return this.Reader[0].Fields;
            }
        }

        public void AddField(RecordField field)
        {
            this.Fields.Add(field);
            this.Call("addField", new { name = field.Name, type = field.Type.ToString().ToLowerInvariant() });
        }

        public void RemoveFields()
        {
            this.Fields.Clear();
            this.Call("removeFields");
        }

        public void SetDefaultSort(string field, SortDirection direction)
        {
            this.SortInfo = new SortInfo(field, direction);
            this.Call("setDefaultSort", field, direction.ToString());
        }

        public override void DataBind()
        {
            this.OnDataBinding(EventArgs.Empty);
            object source = this.DataSource is IListSource ? ((IListSource)this.DataSource).GetList() : this.DataSource;
            this.records = new JArray();
            if (source is IEnumerable)
            {
                JsonReader reader = this.Reader.FirstOrDefault();
                foreach (object item in (IEnumerable)source)
                {
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(item);
                    IEnumerable<string> names = reader != null && reader.Fields.Count > 0
                        ? reader.Fields.Select(f => f.Name).Concat(new[] { reader.ReaderID }.Where(id => id != null && reader.Fields.All(f => f.Name != id)))
                        : properties.Cast<PropertyDescriptor>().Select(p => p.Name);
                    JObject record = new JObject();
                    foreach (string name in names)
                    {
                        PropertyDescriptor property = properties.Find(name, true);
                        object value = property == null ? null : property.GetValue(item);
                        record[name] = value == null || value is DBNull ? JValue.CreateNull() : JToken.FromObject(value);
                    }
                    this.records.Add(record);
                }
            }
            if (Ext.IsAjaxRequest && this.Page != null && this.Page.Request.Form["__EVENTTARGET"] != this.UniqueID)
            {
                this.Call("loadData", this.records);
            }
        }

        /// <summary>Events "refresh" (RefreshData) and "save" (BeforeStoreChanged with the posted `data`).</summary>
        public override void RaisePostBackEvent(string eventArgument)
        {
            AjaxRequest request = AjaxRequest.Current;
            HttpRequest httpRequest = this.Page.Request;
            ParameterCollection parameters = ParameterCollection.Parse(httpRequest.Form["extraParams"]);
            if (eventArgument == "refresh" && this.RefreshData != null)
            {
                int start, limit;
                StoreRefreshDataEventArgs e = new StoreRefreshDataEventArgs(Int32.TryParse(httpRequest.Form["start"], out start) ? start : 0,
                    Int32.TryParse(httpRequest.Form["limit"], out limit) ? limit : Int32.MaxValue, httpRequest.Form["sort"],
                    String.Equals(httpRequest.Form["dir"], "DESC", StringComparison.OrdinalIgnoreCase) ? SortDirection.DESC
                    : String.Equals(httpRequest.Form["dir"], "ASC", StringComparison.OrdinalIgnoreCase) ? SortDirection.ASC : SortDirection.Default,
                    parameters);
                request.Run(() => this.RefreshData(this, e));
                request.Data = this.records;
                request.Total = e.TotalCount < 0 ? this.records.Count : e.TotalCount;
            }
            else if (eventArgument == "save" && this.BeforeStoreChanged != null)
            {
                BeforeStoreChangedEventArgs e = new BeforeStoreChangedEventArgs(new StoreDataHandler(httpRequest.Form["data"]), parameters);
                string idField = this.Reader.Select(r => r.ReaderID).FirstOrDefault();
                if (idField != null && !String.IsNullOrEmpty(httpRequest.Form["data"]))
                {
                    foreach (JToken record in JObject.Parse(httpRequest.Form["data"]).PropertyValues().SelectMany(v => v.Children()))
                    {
                        _ = e.ConfirmationList[(string)record[idField] ?? String.Empty];
                    }
                }
                request.Run(() => this.BeforeStoreChanged(this, e));
                request.Data = new JArray(e.ConfirmationList.Values.Select(r => new JObject { ["recordID"] = r.RecordID, ["confirmed"] = r.Confirmed }));
            }
            else
            {
                base.RaisePostBackEvent(eventArgument);
            }
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Table; }
        }

        /// <summary>
        /// Every field name met in any record joins the header row, in first-seen order, and a
        /// record lacking a field or holding null gets an empty cell; Coolite's Store is a
        /// non-visual data component and writes no table.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            List<string> names = this.records.Cast<JObject>().SelectMany(r => r.Properties().Select(p => p.Name)).Distinct().ToList();
            writer.RenderBeginTag(HtmlTextWriterTag.Tr);
            foreach (string name in names)
            {
                writer.RenderBeginTag(HtmlTextWriterTag.Th);
                writer.WriteEncodedText(name);
                writer.RenderEndTag();
            }
            writer.RenderEndTag();
            foreach (JObject record in this.records)
            {
                writer.RenderBeginTag(HtmlTextWriterTag.Tr);
                foreach (string name in names)
                {
                    writer.RenderBeginTag(HtmlTextWriterTag.Td);
                    JToken value = record[name];
                    writer.WriteEncodedText(value == null || value.Type == JTokenType.Null ? String.Empty : value.ToString());
                    writer.RenderEndTag();
                }
                writer.RenderEndTag();
            }
        }
    }
}
