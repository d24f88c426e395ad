/*
 * A serializable record of one SharePoint group the current user belongs to, written as the XML
 * attributes ID and Name; List fills ID with the group's numeric ID as text.
 */
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Text.RegularExpressions;
using System.Xml.Serialization;
using System.Xml;

namespace BELRELIO.PowerWebForms
{
    public class Group
    {
        [XmlAttribute]
        public string ID { get; set; }
        [XmlAttribute]
        public string Name { get; set; }
        public Group()
        {
        }
    }
}
