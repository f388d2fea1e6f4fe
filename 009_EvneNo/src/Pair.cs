/*
 * A mutable pair of values with parameterless constructors and public setters, so a serializer can
 * create it and then fill it. IntStringPair and StringsPair are closed forms named without type
 * arguments; EnumUtility returns enumeration values and names as IntStringPair.
 */
using System;

namespace EvneNo
{
    /// <summary>
    /// A pair of values.
    /// </summary>
    [Serializable]
    public class Pair<T1, T2>
    {
        public Pair()
        {
        }

        public Pair(T1 first, T2 second)
        {
            First = first;
            Second = second;
        }

        public T1 First { get; set; }

        public T2 Second { get; set; }
    }

    [Serializable]
    public class IntStringPair : Pair<int, string>
    {
        public IntStringPair()
        {
        }

        public IntStringPair(int first, string second)
            : base(first, second)
        {
        }
    }

    [Serializable]
    public class StringsPair : Pair<string, string>
    {
        public StringsPair()
        {
        }

        public StringsPair(string first, string second)
            : base(first, second)
        {
        }
    }
}
