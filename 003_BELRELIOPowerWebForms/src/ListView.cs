/*
 * A plain data holder for one list view: its ID, name, URL and whether it is the default view. It
 * carries no XML attributes, so XmlSerializer would write all four as elements.
 */
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
    public class ListView
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public bool IsDefault { get; set; }
        public string Url { get; set; }
        public ListView()
        {
        }
    }
}
