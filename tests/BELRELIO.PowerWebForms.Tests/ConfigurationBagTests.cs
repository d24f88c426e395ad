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
            bag.GetProperty("grid/COLUMNS").Properties.SetValue("Width", 120);

            Assert.Equal(120, bag.GetIntValue("Grid/Columns/Width"));
            Assert.Null(bag.GetProperty("Grid/Rows"));
            Assert.Equal(7, bag.GetIntValue("Grid/Rows/Height", 7));

            var loaded = new ConfigurationBag();
            loaded.Deserialize(bag.Serialize(false));
            Assert.Equal(120, loaded.GetIntValue("Grid/Columns/Width"));
        }
    }
}
