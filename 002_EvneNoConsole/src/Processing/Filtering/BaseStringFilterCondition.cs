/*
 * Base for conditions whose value is a string. Such a condition counts as set only when the string
 * is neither null nor empty, so whitespace still counts as a value.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Console.Processing.Filtering {
    [DataContract(Name = "BaseString", Namespace = "http://www.evneno.com")]
    public abstract class BaseStringFilterCondition<T> : FilterCondition<String, T> {
        #region Constructors

        public BaseStringFilterCondition() : base() { }
        public BaseStringFilterCondition(FilterItem item) : base(item) { }
        #endregion

        #region Properties

        public override Boolean HasValue { get { return !String.IsNullOrEmpty(this.Value); } }
        #endregion
    }
}
