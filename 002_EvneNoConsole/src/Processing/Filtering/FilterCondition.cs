/*
 * Generic base for serializable filter conditions. It holds an operator and a value, and links the
 * condition to a FilterItem either by reference or, when detached, by that item's Id. Subclasses
 * supply the SQL and the copy.
 */
using System;
using System.Runtime.Serialization;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering {
    [DataContract(Name = "Condition", Namespace = "http://www.evneno.com")]
    public abstract class FilterCondition<T, U> : IFilterCondition {
        #region Constructors

        public FilterCondition() { }

        public FilterCondition(FilterItem item) {
            if (item == null) {
                throw new ArgumentNullException("item", "item is null.");
            }
            this.Item = item;
        }
        #endregion

        #region Properties

        [DataMember]
        public virtual T Value { get; set; }

        [DataMember]
        public virtual U Operator { get; set; }

        public virtual Boolean HasValue { get { return this.Value != null; } }

        private FilterItem item;
        [DataMember(EmitDefaultValue = false)]
        public FilterItem Item {
            get { return this.item; }
            // Clearing Item keeps the old item's Id in Id, and setting an item zeroes Id.
            // GetValidId therefore still answers after detaching, and Id is omitted from
            // serialization while an item is attached. Example: setting Item to null on a
            // condition whose item has Id 5 leaves Id at 5.
            set {
                if (value == null) {
                    if (this.item != null) {
                        this.Id = this.item.Id;
                    }
                }
                else {
                    this.Id = 0;
                }
                this.item = value;
            }
        }

        [DataMember(EmitDefaultValue = false)]
        public Int32 Id { get; private set; }

        public Int32 GetValidId() {
            return this.item == null ? this.Id : this.item.Id;
        }
        #endregion

        #region Methods

        protected IFilterCondition UpdateCopy(FilterCondition<T, U> condition) {
            condition.Id = this.Id;
            // Writes the field rather than the property, so the copy's Id is not zeroed when an
            // item is present.
            condition.item = this.item;
            condition.Operator = this.Operator;
            condition.Value = this.Value;
            return condition;
        }
        #endregion

        #region IFilterCondition Members

        public abstract ISqlWhereClause GetSql(String columnDefinition);

        public abstract IFilterCondition Clone();
        #endregion
    }
}
