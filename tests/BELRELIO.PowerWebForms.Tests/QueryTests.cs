/*
 * Runs DataServices.IntLoad over the Orders list of a farm file that each test instance writes to
 * its own temp path and names in SHAREPOINT_FARM. The tests check which item IDs SearchSpec
 * filters select: and/or grouping, lookups and joins, dates compared by day, and blank values.
 */
using System;
using System.IO;
using System.Linq;
using BELRELIO.PowerWebForms;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>The CAML that SearchSpec and QueryTreeFactory write, run by Load over lists of a farm file of the test's own.</summary>
    public class QueryTests : IDisposable
    {
        private const string SiteUrl = "http://127.0.0.1:8080/";
        /// <summary>
        /// xUnit makes one instance per test, so each test gets its own farm file.
        /// </summary>
        private readonly string farmFile = Path.Combine(Path.GetTempPath(), "query-farm-" + Guid.NewGuid().ToString("N") + ".xml");

        private const string Farm = @"<Farm BuildVersion='14.0.7015.1000' CurrentUser='CONTOSO\administrator'>
  <WebApplications><WebApplication Url='http://127.0.0.1:8080/'><Site Id='7b8a3f52-4c1e-4f7a-9c55-2f1d0a6e9b01' Url='/'>
    <Users><User ID='6' LoginName='CONTOSO\administrator' Name='Administrator' IsSiteAdmin='true' /></Users>
    <Web Id='3e1c2b7a-90d4-4d3f-8f0e-6a2b5c7d9e12' Url='/' Title='Team Site'><Lists>
      <List Id='{0a1b2c3d-0000-0000-0000-000000000001}' Title='Customers'>
        <Fields><Field ID='{0a1b2c3d-0000-0000-0000-0000000000a1}' Name='Country' DisplayName='Country' Type='Text' /></Fields>
        <Items>
          <Item ID='1'><Value Field='Title'>Contoso</Value><Value Field='Country'>DE</Value></Item>
          <Item ID='2'><Value Field='Title'>Fabrikam</Value><Value Field='Country'>US</Value></Item>
          <Item ID='3'><Value Field='Title'>Northwind</Value><Value Field='Country'>US</Value></Item>
        </Items>
      </List>
      <List Id='{0a1b2c3d-0000-0000-0000-000000000002}' Title='Orders'>
        <Fields>
          <Field ID='{0a1b2c3d-0000-0000-0000-0000000000b1}' Name='Amount' DisplayName='Amount' Type='Number' />
          <Field ID='{0a1b2c3d-0000-0000-0000-0000000000b2}' Name='Customer' DisplayName='Customer' Type='Lookup' List='Customers' ShowField='Title' />
          <Field ID='{0a1b2c3d-0000-0000-0000-0000000000b3}' Name='Due' DisplayName='Due' Type='DateTime' />
          <Field ID='{0a1b2c3d-0000-0000-0000-0000000000b4}' Name='Region' DisplayName='Region' Type='Choice'><CHOICES><CHOICE>North</CHOICE><CHOICE>South</CHOICE></CHOICES></Field>
        </Fields>
        <Items>
          <Item ID='1'><Value Field='Title'>Alpha</Value><Value Field='Amount'>10</Value><Value Field='Customer'>1;#Contoso</Value><Value Field='Due'>2024-01-10T09:00:00</Value><Value Field='Region'>North</Value></Item>
          <Item ID='2'><Value Field='Title'>Beta</Value><Value Field='Amount'>250</Value><Value Field='Customer'>2;#Fabrikam</Value><Value Field='Due'>2024-02-01T00:00:00</Value><Value Field='Region'>South</Value></Item>
          <Item ID='3'><Value Field='Title'>Gamma</Value><Value Field='Amount'>75</Value><Value Field='Customer'>3;#Northwind</Value><Value Field='Due'>2024-01-10T18:30:00</Value></Item>
          <Item ID='4'><Value Field='Title'>Delta</Value><Value Field='Amount'>500</Value><Value Field='Region'>North</Value></Item>
        </Items>
      </List>
    </Lists></Web>
  </Site></WebApplication></WebApplications>
</Farm>";

        public QueryTests()
        {
            File.WriteAllText(farmFile, Farm);
            Environment.SetEnvironmentVariable("SHAREPOINT_FARM", farmFile);
        }

        public void Dispose()
        {
            File.Delete(farmFile);
        }

        /// <summary>
        /// Each spec's Clause joins it to the next spec. With AND on Amount and OR on Region the
        /// first test expects 1,4, which fits Amount AND Region OR Title; joining Region to Amount
        /// by OR would give 1,2,3,4.
        /// </summary>
        private static SearchSpec Spec(string field, string op, string value, string type = "Text", string clause = "AND", bool left = false, bool right = false)
        {
            return new SearchSpec { FieldName = field, Operator = op, FieldValue = value, Type = type, Clause = clause, LeftParenthesis = left, RightParenthesis = right };
        }

        private static ListItem[] Load(string[] fieldNames, string sortField, params SearchSpec[] specs)
        {
            ListItemCollectionResult result = new DataServices().IntLoad(SiteUrl, "Orders", specs, fieldNames, "", sortField, true, 0, false);
            // A loader error fails the test here with its message, rather than showing up as a
            // wrong list of IDs.
            Assert.Null(result.ErrorMessage);
            return result.ListItems;
        }

        private static string Ids(params SearchSpec[] specs)
        {
            return string.Join(",", Load(null, "ID", specs).Select(i => i.GetValue("ID")));
        }

        /// <summary>
        /// Without parentheses, item 4 (500, North) meets the AND pair and item 1 (Alpha) meets the
        /// title test, while items 2 (South) and 3 (no Region) meet neither. With the parentheses,
        /// Amount &gt; 50 must hold as well, which drops item 1 (10).
        /// </summary>
        [Fact]
        public void AndBindsTighterThanOrAndParenthesesGroup()
        {
            // Amount > 50 AND Region = North OR Title begins with "Al"
            Assert.Equal("1,4", Ids(Spec("Amount", "Greater", "50", "Number"), Spec("Region", "Equals", "North", clause: "OR"), Spec("Title", "BeginsWith", "Al")));
            // Amount > 50 AND (Region = North OR Title begins with "Al")
            Assert.Equal("4", Ids(Spec("Amount", "Greater", "50", "Number"), Spec("Region", "Equals", "North", clause: "OR", left: true), Spec("Title", "BeginsWith", "Al", right: true)));
        }

        /// <summary>
        /// A Lookup compares the stored ID, the 2 of "2;#...", not the shown text.
        /// Customer=Customers.ID:Country joins Customers on ID and filters on its Country;
        /// customers 2 and 3 are US, which gives orders Beta and Gamma, with the joined value named
        /// Customers$Country.
        /// </summary>
        [Fact]
        public void LookupsMatchByIdAndJoinTheLookedUpList()
        {
            Assert.Equal("2", Ids(Spec("Customer", "Equals", "2", "Lookup")));

            ListItem[] american = Load(new[] { "Title", "Customer", "Customers$Country" }, "Title", Spec("Customer=Customers.ID:Country", "Equals", "US"));
            Assert.Equal(new[] { "Beta", "Gamma" }, american.Select(i => i.GetValue("Title")));
            Assert.Equal("US", american[0].GetValue("Customers$Country"));
        }

        /// <summary>
        /// Items 1 and 3 fall on the same day, at 09:00 and 18:30. A date alone matches the whole
        /// day, while a given time compares exactly, so only 18:30 and item 2's later day pass
        /// noon.
        /// </summary>
        [Fact]
        public void DatesCompareByDayUnlessATimeIsGiven()
        {
            Assert.Equal("1,3", Ids(Spec("Due", "Equals", "2024-01-10", "DateTime")));
            Assert.Equal("2,3", Ids(Spec("Due", "Greater", "2024-01-10 12:00", "DateTime")));
        }

        /// <summary>
        /// Only item 3 lacks a Region. The blank Title spec with IgnoreBlank is left out, so only
        /// Amount &lt; 100 filters: items 1 (10) and 3 (75).
        /// </summary>
        [Fact]
        public void BlankValuesAreSkippedOrFoundByIsNull()
        {
            Assert.Equal("3", Ids(Spec("Region", "IsNull", "")));
            SearchSpec blank = Spec("Title", "Equals", "");
            blank.IgnoreBlank = true;
            Assert.Equal("1,3", Ids(blank, Spec("Amount", "Less", "100", "Number")));
        }
    }
}
