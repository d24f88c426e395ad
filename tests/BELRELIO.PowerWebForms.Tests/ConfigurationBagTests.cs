/*
 * Tests ConfigurationBag paths, typed getters with defaults, and a Serialize/Deserialize round
 * trip into a new bag.
 */
using BELRELIO.PowerWebForms;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    public class ConfigurationBagTests
    {
        [Fact]
        public void PathsReachNestedPropertiesAndSurviveSerialization()
        {
            var bag = new ConfigurationBag();
            bag.CreatePath("Grid/Columns/Width");
            // The path differs in case from the one given to CreatePath, so lookups by path are
            // expected to ignore case.
            bag.GetProperty("grid/COLUMNS").Properties.SetValue("Width", 120);

            Assert.Equal(120, bag.GetIntValue("Grid/Columns/Width"));
            // Grid/Rows was never created, so GetProperty gives null and GetIntValue falls back to
            // the default 7.
            Assert.Null(bag.GetProperty("Grid/Rows"));
            Assert.Equal(7, bag.GetIntValue("Grid/Rows/Height", 7));

            var loaded = new ConfigurationBag();
            loaded.Deserialize(bag.Serialize(false));
            Assert.Equal(120, loaded.GetIntValue("Grid/Columns/Width"));
        }

        [Fact]
        public void LineBreaksAndNumberArraysKeepTheirValues()
        {
            var bag = new ConfigurationBag();
            bag.Add(new ConfigurationProperty { Name = "Note", Multiline = true, Value = "a\r\nb\nc" });
            bag.Add(new ConfigurationProperty { Name = "Widths", SerializeAs = SerializeAsValues.TypeOfDoubleArray, Value = new object[] { 1, 2.5 } });
            // TypeOfDoubleArray turns the mixed int and double into a double[], with 1 read as
            // 1.0.
            Assert.Equal(new[] { 1.0, 2.5 }, (double[])bag.GetValue("Widths"));

            var loaded = new ConfigurationBag();
            loaded.Deserialize(bag.Serialize(false));
            // The CRLF in Note is expected back as a plain LF after the round trip.
            Assert.Equal("a\nb\nc", loaded.GetStringValue("Note"));
        }
    }
}
