using System;

namespace EvneNo.Console.Processing.Reports
{
    /// <summary>
    /// A filter column of a report (a row of Reports_GetReportFilterColumns).
    /// </summary>
    public class ReportColumnInfo
    {
        public ReportColumnInfo(int id, string title, string definition, Guid? primaryKeyId, string foreignKey, string condition)
        {
            Id = id;
            Title = title;
            Definition = definition;
            PrimaryKeyId = primaryKeyId;
            ForeignKey = foreignKey;
            Condition = condition;
        }

        public int Id { get; private set; }
        public string Title { get; private set; }

        /// <summary>
        /// The SQL expression of the column.
        /// </summary>
        public string Definition { get; private set; }

        /// <summary>
        /// The FilterPrimaryKeys row of a list column.
        /// </summary>
        public Guid? PrimaryKeyId { get; private set; }

        /// <summary>
        /// The column joined to the primary key's table.
        /// </summary>
        public string ForeignKey { get; private set; }

        /// <summary>
        /// A custom SQL condition with the VALUE or XMLVALUE token.
        /// </summary>
        public string Condition { get; private set; }
    }
}
