using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>Records loaded over HTTP from the served server.</summary>
    public class ServedRecordTests
    {
        private const string Ns = "http://forms-services.example/";
        private const string Customers = @"<List Id='{11111111-2222-3333-4444-555555555555}' Title='Customers' Url='Lists/Customers'>
  <Fields><Field Name='City' DisplayName='City' Type='Text' /></Fields>
  <Items><Item ID='1'><Value Field='Title'>Acme</Value><Value Field='City'>Athens</Value></Item></Items></List>";

        [Fact]
        public void LoadRecordAnswersOverSoapAndJson()
        {
            using (var farm = new ServedFarm(Customers))
            {
                XElement soap = farm.Soap("PWFDataServices.asmx", Ns, "LoadRecord",
                    "<ListUrl>" + farm.Url + "</ListUrl><ListIdOrName>Customers</ListIdOrName><ID>1</ID><versionNo>0</versionNo>");
                Assert.Contains(soap.Descendants(XName.Get("ListItemValue", Ns)), v => (string)v.Attribute("Name") == "City" && v.Value == "Athens");

                string json = farm.Json("PWFDataServices.asmx", "LoadRecord", "{\"ListUrl\":\"" + farm.Url + "\",\"ListIdOrName\":\"Customers\",\"ID\":\"1\",\"versionNo\":0}");
                Assert.Contains("\"Value\":\"Acme\"", json);
            }
        }
    }
}
