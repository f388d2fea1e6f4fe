// Stand-in for Microsoft.Deployment.WindowsInstaller.Record: fields numbered from 1, field 0 being the format text.
using System;

namespace Microsoft.Deployment.WindowsInstaller
{
    public class Record
    {
        private readonly object[] fields;

        public Record(params object[] fields)
        {
            this.fields = new object[fields.Length + 1];
            Array.Copy(fields, 0, this.fields, 1, fields.Length);
        }

        public object this[int field]
        {
            get { return field < fields.Length ? fields[field] : null; }
        }

        // a null or non-numeric field reads as 0
        public int GetInteger(int field)
        {
            int value;
            return int.TryParse(Convert.ToString(this[field]), out value) ? value : 0;
        }
    }
}
