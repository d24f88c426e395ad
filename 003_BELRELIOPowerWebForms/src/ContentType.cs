using System;
using Microsoft.SharePoint;
using System.Xml.Serialization;
using System.Web.Script.Serialization;

using System.Globalization;
using System.Threading;


namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Describes a content type for templates. SPContentType is left out of both JSON and XML
    /// serialization, so a deserialized instance never has it.
    /// </summary>
    public class ContentType
    {
        /// <summary>
        /// The unique identifier of the content type - this is the Guid contained within the full Content Type ID
        /// </summary>
        public string ID { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Name as localized in the site
        /// </summary>
        public string LocalName { get; set; }
        /// <summary>
        /// True if this is a special content type that represents a folder instead of an item, false otherwise
        /// </summary>
        public bool IsFolder { get; set; }

        /// <summary>
        /// The underlying SharePoint content type 
        /// </summary>
        [ScriptIgnoreAttribute()]
        [XmlIgnore]
        public SPContentType SPContentType { get; set; }

        /// <summary>
        /// Parameterless constructor for serializers that create the object before filling its
        /// properties.
        /// </summary>
        public ContentType() { }

        public ContentType(SPContentType ct, SPList list)
        {
            this.SPContentType = ct;

            // Name is read once under en-US and once under the web's locale. This relies on
            // SPContentType.Name following the thread's UI culture, and CurrentCulture is switched
            // along with it.
            CultureInfo c = Thread.CurrentThread.CurrentUICulture;
            CultureInfo fc = Thread.CurrentThread.CurrentCulture;

            // set ID to US culture
            ID = ct.Id.ToString();

            // set name to US culture
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US");
            Thread.CurrentThread.CurrentCulture = Thread.CurrentThread.CurrentUICulture;
            Name = ct.Name;

            // set local name to list culture
            Thread.CurrentThread.CurrentUICulture = list.ParentWeb.Locale;
            Thread.CurrentThread.CurrentCulture = Thread.CurrentThread.CurrentUICulture;
            LocalName = ct.Name;

            // restore previous culture
            Thread.CurrentThread.CurrentUICulture = c;
            Thread.CurrentThread.CurrentCulture = fc;

            IsFolder = Utils.IsFolderContentType(ct);
        }

        /// <summary>
        /// Returns the name read under en-US, then sets both thread cultures back to the saved ones.
        /// </summary>
        static public string GetUSName(SPContentType ct)
        {
            string s = ct.Name;

            CultureInfo c = Thread.CurrentThread.CurrentUICulture;
            CultureInfo fc = Thread.CurrentThread.CurrentCulture;

            // set name to US culture
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US");
            Thread.CurrentThread.CurrentCulture = Thread.CurrentThread.CurrentUICulture;
            string USName = ct.Name;

            // restore previous culture
            Thread.CurrentThread.CurrentUICulture = c;
            Thread.CurrentThread.CurrentCulture = fc;

            return USName;
        }
    }
}
