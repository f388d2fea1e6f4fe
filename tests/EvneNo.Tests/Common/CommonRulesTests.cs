/*
 * Tests the shared helpers in EvneNo.Config: escaping text for HTML, SQL and CSV, and change
 * tracking in profile settings. They also cover enum flag and name utilities, the Join and Compare
 * extensions, parsing and formatting IP and MAC addresses, wildcard matching and reading common
 * app settings. Rights and Settings are small fixtures used by the tests.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Runtime.Serialization;
using System.Text;
using EvneNo.Config;
using Xunit;

namespace EvneNo.Tests.Common
{
    public class CommonRulesTests
    {
        /// <summary>
        /// Flags enum with bits 1, 2 and 4. All is their union, 7, and Everything is another name
        /// for 7, so six names carry five distinct values.
        /// </summary>
        [Flags]
        private enum Rights
        {
            None = 0,
            Read = 1,
            Write = 2,
            Delete = 4,
            All = 7,
            Everything = All
        }

        /// <summary>
        /// A profile settings class whose setter passes the property name and its field to
        /// SetValue, which is what the Modified checks below rely on.
        /// </summary>
        [DataContract]
        private class Settings : ProfileSettingsBase
        {
            private string name;

            [DataMember]
            public string Name
            {
                get { return name; }
                set { SetValue("Name", ref name, value); }
            }
        }

        [Fact]
        public void StringProcessorsEscapeForHtmlSqlAndCsv()
        {
            // HTML escaping covers <, >, &, the double quote and the single quote. SQL escaping
            // doubles a single quote. Quoter wraps the text in double quotes and doubles any
            // inside it, as CSV does.
            Assert.Equal("&lt;a href=&quot;x&quot;&gt;&amp;&apos;", StringProcessors.EscapeForHtml("<a href=\"x\">&'"));
            Assert.Equal("O''Brien", StringProcessors.EscapeForSql("O'Brien"));
            Assert.Equal("\"a\"\"b\"", StringProcessors.Quoter("a\"b"));
        }

        [Fact]
        public void ProfileSettingsAreModifiedOnlyByAChangedValue()
        {
            var settings = new Settings();
            // Setting null over the initial null is no change, so Modified stays false. Later,
            // after Modified is reset, setting "a" over "a" is no change either.
            settings.Name = null;
            Assert.False(settings.Modified);
            settings.Name = "a";
            Assert.True(settings.Modified);

            settings.Modified = false;
            settings.Name = "a";
            Assert.False(settings.Modified);
            // Name survives a write and read through the data-contract serializer.
            Assert.Equal("a", new XmlDataContractSerializer<Settings>().Read(new XmlDataContractSerializer<Settings>().Write(settings)).Name);
        }

        [Fact]
        public void FlagsNeedAllBitsAndAnyFlagNeedsOne()
        {
            // IsFlagSet needs every bit of the flag: Read|Write is 3 and All is 7, so the second
            // check fails on the missing 4. IsAnyFlagSet needs only one shared bit.
            Assert.True(EnumUtility.IsFlagSet(Rights.Read | Rights.Write, Rights.Write));
            Assert.False((Rights.Read | Rights.Write).IsFlagSet(Rights.All));
            Assert.True(EnumUtility.IsAnyFlagSet(Rights.Read, Rights.All));
            Assert.False(EnumUtility.IsAnyFlagSet(Rights.Read, Rights.Write | Rights.Delete));
            // 8 has no name, so it is not defined. Parse is expected to ignore case.
            Assert.False(((Rights)8).IsDefined());
            Assert.Equal(Rights.Delete, EnumUtility.Parse<Rights>("delete"));
        }

        [Fact]
        public void ValuesListKeepsOnlyValuesWithinTheMask()
        {
            // The mask keeps values whose bits all lie within 3: None 0, Read 1 and Write 2, but
            // not Delete 4 or All 7. Without a mask the list has 5 entries for the six names, and
            // the name given for 7 is All.
            List<IntStringPair> values = EnumUtility.GetValuesAsList<Rights>(3);
            Assert.Equal(new[] { "None", "Read", "Write" }, values.ConvertAll(p => p.Second).ToArray());
            Assert.Equal(5, EnumUtility.GetValuesAsList<Rights>().Count);
            Assert.Equal("All", EnumUtility.GetNameFromValue(Rights.Everything));
        }

        [Fact]
        public void JoinSeparatesItemsAndAppendsToTheBuilder()
        {
            var sb = new StringBuilder("SELECT ");
            // Join with a builder appends each item through the selector, putting the separator
            // only between items. With no items it gives an empty string. Compare needs equal
            // length and equal bytes.
            new[] { 1, 2, 3 }.Join(",", sb, i => "[F" + i + "]");
            Assert.Equal("SELECT [F1],[F2],[F3]", sb.ToString());
            Assert.Equal(string.Empty, new string[0].Join(","));
            Assert.True(new byte[] { 1, 2 }.Compare(new byte[] { 1, 2 }));
            Assert.False(new byte[] { 1, 2 }.Compare(new byte[] { 1 }));
        }

        [Fact]
        public void AddressesAreParsedAndFormattedBack()
        {
            // Only dotted IPv4 text is parsed: a non-digit part or an IPv6 address gives null.
            Assert.Equal(new byte[] { 10, 0, 0, 1 }, ConversionHelper.ParseIPAddress("10.0.0.1"));
            Assert.Null(ConversionHelper.ParseIPAddress("10.0.0.x"));
            Assert.Null(ConversionHelper.ParseIPAddress("fe80::12"));
            Assert.Equal("192.168.1.20", ConversionHelper.IPAddressToString(new byte[] { 192, 168, 1, 20 }));

            // A MAC may mix colons, dashes and no separator, in either case. It is written back in
            // upper case with dashes, and five bytes give null.
            byte[] mac = ConversionHelper.ParseMacAddress("00:1a:2B-3c4d5e");
            Assert.Equal("00-1A-2B-3C-4D-5E", ConversionHelper.MacAddressToString(mac));
            Assert.Null(ConversionHelper.ParseMacAddress("00-1A-2B-3C-4D"));
        }

        [Fact]
        public void WildcardsMatchWholeTextIgnoringCase()
        {
            // * matches any run of characters and ? exactly one, against the whole text and
            // ignoring case. doc12 fails because ? takes only the 1. Null never matches.
            var matcher = new WildcardMatcher(@"C:\Users\*\doc?.txt");
            Assert.True(matcher.IsMatch(@"c:\users\ann\DOC1.txt"));
            Assert.False(matcher.IsMatch(@"c:\users\ann\doc12.txt"));
            Assert.False(matcher.IsMatch(null));
        }

        [Fact]
        public void CommonSettingIsRequiredUnlessSaidOtherwise()
        {
            // A missing key throws ConfigurationErrorsException unless false is passed, in which
            // case it gives null.
            Assert.Equal("test pass phrase", ConfigHelper.GetCommonAppSettingsValue("SqlServerPassPhrase"));
            Assert.Null(ConfigHelper.GetCommonAppSettingsValue("NoSuchKey", false));
            Assert.Throws<ConfigurationErrorsException>(() => ConfigHelper.GetCommonAppSettingsValue("NoSuchKey"));
        }
    }
}
