/*
 * Describes one toolbox control type read from a Control XML element. Init keeps the element and
 * reads its name and two flags, and PropertyBag turns the element's Property children into
 * configuration properties on each read.
 */
using System;
using System.Collections.Generic;
using System.Xml.Linq;
using BELRELIO.PowerForms.Core.ControlConfiguration;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms
{
    public class GenericControl
    {
        #region "Non-Static"
        /// <summary>
        /// Kept so PropertyBag can re-read the element; Init must run before PropertyBag is read.
        /// </summary>
        XElement Element;

        public string Name { get; set; }

        public bool IsLookup { get; set; }
        public bool IsPeoplePicker { get; set; }

        #region propertybag
        /// <summary>
        /// Builds a new bag on every get, so changes made to a returned bag are not kept by this
        /// object. An element with no Property children yields an empty bag.
        /// </summary>
        public ConfigurationBag PropertyBag
        {
            get
            {
                ConfigurationBag b = new ConfigurationBag();

                IEnumerable<XElement> settings = Element.Elements("Property");

                foreach (XElement xe in settings)
                {
                    ConfigurationProperty p = new ConfigurationProperty();
                    p.Deserialize(xe);

                    b.Add(p);
                }

                return b;
            }
        }
        #endregion

        public void Init(XElement element)
        {
            Element = element;

            if (element.Attribute("Name") != null)
                Name = element.Attribute("Name").Value;
            // A flag becomes true only for the text "true" in any letter case. A missing attribute
            // leaves the flag as it was, which is false for a new object.
            if (element.Attribute("IsLookup") != null)
                IsLookup = element.Attribute("IsLookup").Value.ToLower(Localizer.CI_US)=="true";
            
            if (element.Attribute("IsPeoplePicker") != null)
                IsPeoplePicker = element.Attribute("IsPeoplePicker").Value.ToLower(Localizer.CI_US) == "true";
        }
        #endregion
    }
}
