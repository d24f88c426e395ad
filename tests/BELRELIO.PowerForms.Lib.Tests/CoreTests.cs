using System.Linq;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Core.ControlConfiguration;
using BELRELIO.PowerForms.Lib;
using Xunit;

namespace BELRELIO.PowerForms.Lib.Tests
{
    // The rules of the designer's Core types and Utils that touch no WPF type.
    public class CoreTests
    {
        [Fact]
        public void SearchSpecDisplayStringsShowParenthesesAndClause()
        {
            var spec = new SearchSpec { FieldName = "Title", FieldValue = "A", Operator = "Equals", Clause = "OR", LeftParenthesis = true, RightParenthesis = true };

            Assert.Equal("(Title Equals A)", spec.ShortDisplayStringNoClause);
            Assert.Equal("(Title Equals A) OR", spec.ShortDisplayString);
        }

        [Fact]
        public void ListQueryCriteriaStringReadsOptionalPartsAndDropsShortEntries()
        {
            var query = new ListQuery { CriteriaAsString = "Title;A;Contains;Text;or;yes;(;|Short;x|Status;B;Equals;Choice" };

            Assert.Equal(2, query.Criteria.Count);
            var first = query.Criteria[0];
            Assert.Equal("OR", first.Clause);
            Assert.True(first.IgnoreBlank);
            Assert.True(first.LeftParenthesis);
            Assert.False(first.RightParenthesis);
            Assert.Equal("AND", query.Criteria[1].Clause);
            Assert.Equal("Title;A;Contains;Text;OR;Yes;(;|Status;B;Equals;Choice;AND;No;;", query.CriteriaAsString);
        }

        [Fact]
        public void ListQueryCloneCopiesListsButNotTheName()
        {
            var query = new ListQuery(new[] { new ListQuery() }) { Url = "http://x", AttributesAsString = "Title; ;ID", SortAscending = false, MaxRows = 5, CriteriaAsString = "ID;1;Equals;Integer" };

            var clone = query.Clone();

            Assert.Equal("ListQuery2", query.Name);
            Assert.Equal("ListQuery1", clone.Name);
            Assert.Equal(new[] { "Title", "ID" }, clone.Attributes);
            Assert.NotSame(query.Criteria[0], clone.Criteria[0]);
            Assert.False(clone.SortAscending);
            Assert.Equal(5, clone.MaxRows);
        }

        [Fact]
        public void WebServiceCallStringFormsAndClone()
        {
            var call = new WebServiceCall { ParametersAsString = "a;1|broken|b;2;3|c;", AttributesAsString = "id;title", AttributeHeadersAsString = "Caption" };

            Assert.Equal("a;1|c;", call.ParametersAsString);
            var attributes = call.GetAttributesFromStrings().ToList();
            Assert.Equal("Caption", attributes[0].Header);
            Assert.Equal("title", attributes[1].Header);

            call.HeadersAsString = "X-Key;v";
            var clone = call.Clone();
            Assert.Equal("X-Key;v", clone.HeadersAsString);
            Assert.NotSame(call.Parameters[0], clone.Parameters[0]);
        }

        [Fact]
        public void ConfigurationBagSerializesAndReadsBackTypedValues()
        {
            var bag = new ConfigurationBag();
            bag.Deserialize("<PS><P Name=\"Wrap\" SerializeAs=\"Bool\" /><P Name=\"Width\" SerializeAs=\"Double\" /><P Name=\"Columns\" SerializeAs=\"String\" IsMultiProperty=\"True\"><PT><P Name=\"Field\" SerializeAs=\"String\" /></PT></P></PS>");
            bag.GetProperty("Wrap").Value = "true";
            bag.GetProperty("Width").Value = "12.5";
            bag.GetProperty("Columns").AddChild()[0].Value = "Title";

            string values = bag.Serialize(true);
            Assert.Equal("<PS><P Name=\"Wrap\" Value=\"True\"  ></P><P Name=\"Width\" Value=\"12.5\"  ></P><P Name=\"Columns\"  ><PS><P Name=\"Field\" Value=\"Title\"  ></P></PS></P></PS>", values);

            var fresh = new ConfigurationBag();
            fresh.Deserialize(bag.Serialize(false));
            fresh.Deserialize(values);
            Assert.Equal(true, fresh.GetProperty("Wrap").Value);
            Assert.Equal(SerializeAsValues.Boolean, fresh.GetProperty("Wrap").SerializeAs);
            Assert.Equal(12.5, fresh.GetDoubleValue("Width"));
            Assert.Equal("Title", fresh.GetStringValue("Columns/Field"));
        }

        [Fact]
        public void SerializationHelperTextsAreTheServersAndInverse()
        {
            foreach (SerializeAsValues v in System.Enum.GetValues(typeof(SerializeAsValues)))
            {
                Assert.Equal(v, SerializationHelper.GetSerializeAsValue(SerializationHelper.GetDisplayString(v)));
            }
            Assert.Equal("Bool", SerializationHelper.GetDisplayString(SerializeAsValues.Boolean));
            Assert.Equal(SerializeAsValues.String, SerializationHelper.GetSerializeAsValue("Unknown"));
        }

        [Fact]
        public void LocalizerFallsBackToTheKeyAndAppliesToTheGlobalOne()
        {
            var local = new Localizer();
            local.SetTranslation("Generic_Error", "Fehler");

            Assert.Equal("Missing_Key", local.GetTranslation("Missing_Key"));
            local.ApplyToGlobalLocalizer();
            Assert.Equal("Fehler", Localizer.Instance.GetTranslation("Generic_Error"));
        }

        [Fact]
        public void UtilsReadsLookupValuesAndUSNumbers()
        {
            Assert.Equal("3", Utils.GetIdFromLookupValue("3;#Alpha"));
            Assert.Equal("Alpha", Utils.GetNameFromLookupValue("3;#Alpha"));
            Assert.Equal("1, 2", Utils.GetLookupValues("1;#A;#2;#B", ", "));
            Assert.Equal("A, B", Utils.GetLookupNames("1;#A;#2;#B", ", "));
            Assert.Equal(1234, Utils.ConvertUSInt("1,234", 0));
            Assert.Equal(7, Utils.ConvertUSInt("abc", 7));
            Assert.Equal(1.5, Utils.ConvertUSDoubleNullable("1.5"));
            Assert.Null(Utils.ConvertUSDoubleNullable(""));
        }

        [Fact]
        public void VersionIsEncryptedWithTheSettingsKey()
        {
            string encrypted = Utils.Encrypt("1.0.0.0", LibrarySettings.VersionEncryptionKey);

            Assert.Equal(encrypted, Utils.Encrypt("1.0.0.0", LibrarySettings.VersionEncryptionKey));
            Assert.NotEqual("1.0.0.0", encrypted);
        }
    }
}
