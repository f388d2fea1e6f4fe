using System.Text.RegularExpressions;

namespace EvneNo
{
    /// <summary>
    /// Matches text against a pattern with '*' (any characters) and '?' (one character), ignoring case.
    /// </summary>
    public class WildcardMatcher
    {
        private readonly Regex regex;

        public WildcardMatcher(string pattern)
        {
            string expression = Regex.Escape(pattern).Replace(@"\*", ".*").Replace(@"\?", ".");
            regex = new Regex("^" + expression + "$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        }

        public bool IsMatch(string text)
        {
            return text != null && regex.IsMatch(text);
        }
    }
}
