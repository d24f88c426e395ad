/*
 * A plain data holder for one list customization: an integer Id plus the list URL and display
 * name, content type name, condition, metadata and JSON text. Unlike the XML-attributed types, it
 * has no serialization attributes, and all its strings start as null.
 */
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
    public class ListCustomization
    {
        public int Id { get; set; }
        public string ListUrl { get; set; }
        public string ListDisplayName { get; set; }
        public string ContentTypeName { get; set; }
        public string Condition { get; set; }
        public string Metadata { get; set; }
        public string JSON { get; set; }
        public ListCustomization()
        {
        }

    }
}
