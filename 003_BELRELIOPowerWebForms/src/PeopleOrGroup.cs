/*
 * A plain data holder for a user or group entry: an integer ID, an IsGroup flag, name, login name,
 * email, a site-admin flag and a free-text Type. Nothing here fills or checks these values.
 */
using System;
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
    public class PeopleOrGroup
    {
        public int ID { get; set; }
        public bool IsGroup { get; set; }
        public string Name { get; set; }
        public string LoginName { get; set; }
        public string Email { get; set; }
        public bool IsSiteAdmin { get; set; }
        public string Type { get; set; }
        public PeopleOrGroup()
        {
        }
    }
}
