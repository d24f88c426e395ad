/*
 * An XML-serializable name/value pair used as one entry of a ListItem, with Name as an attribute
 * and Value as element text. A companion history record keeps a value as text with its Date and
 * User as attributes. Both are plain strings, and no format is enforced here.
 */
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Xml.Serialization;
using System.Xml;

namespace BELRELIO.PowerWebForms
{
    public class ListItemValue
    {
        [XmlAttribute]
        public string Name { get; set; }
        [XmlText]
        public string Value { get; set; }
        public ListItemValue()
        {
        }

        public ListItemValue(string name, string value)
        {
            this.Name = name;
            this.Value = value;
        }
    }

    public class ListItemValueHistory
    {
        [XmlText]
        public string Value { get; set; }
        [XmlAttribute]
        public string Date { get; set; }
        [XmlAttribute]
        public string User { get; set; }
        public ListItemValueHistory()
        {
        }
    }
}
