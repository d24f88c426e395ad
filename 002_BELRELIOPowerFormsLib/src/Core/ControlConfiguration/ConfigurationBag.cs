/*
 * Holds a list of configuration properties, finds them by slash-separated, case-insensitive paths,
 * and merges XML into the list. When a name is not yet present, Deserialize adds the parsed
 * property whole. When it is present, Deserialize copies only the value, or, for multi-properties,
 * builds children from the existing templates. Serialize wraps each property's own XML in a PS
 * element.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

namespace BELRELIO.PowerForms.Core.ControlConfiguration
{
    public class ConfigurationBag : List<ConfigurationProperty>
    {
        /// <summary>
        /// Hides List.Add only to forward to it, so a call made through a
        /// List&lt;ConfigurationProperty&gt; reference has the same effect.
        /// </summary>
        public new void Add(ConfigurationProperty prop)
        {
            base.Add(prop);
        }

        /// <summary>
        /// Gets value of first property fulfiling condition. Path can be complex (o1/o2/o3/val)
        /// </summary>
        /// <param name="propName"></param>
        /// <returns></returns>
        public object GetValue(string propName)
        {
            ConfigurationProperty prop = GetProperty(propName);

            // Also gives null when the property exists but holds null, so a null result does not
            // prove the path is missing.
            if (prop == null) return null;

            return prop.Value;
        }

        public ConfigurationProperty GetProperty(string path)
        {
            List<ConfigurationProperty> properties = GetProperties(path);
            
            if (properties.Count == 0) return null;

            return properties[0];
        }

        /// <summary>
        /// Returns every match, not just the first. The first path segment is compared
        /// case-insensitively with each property name, and the rest of the path is searched among
        /// the children of each match. For "a/b", every child named b of every property named a is
        /// returned, in list order. A null or empty path gives an empty list.
        /// </summary>
        public List<ConfigurationProperty> GetProperties(string path)
        {
            List<ConfigurationProperty> propList = new List<ConfigurationProperty>();

            if (string.IsNullOrEmpty(path)) return propList;

            string[] names = path.Split(new char[] { '/' });

            foreach (ConfigurationProperty p in this)
            {
                if (p.Name.ToLower(Localizer.CI_US) == names[0].ToLower(Localizer.CI_US))
                {
                    if (names.Length == 1)
                    {
                        propList.Add(p);
                    }
                    else
                    {
                        // let's look for subproperties
                        string newPath = "";
                        // Rejoins the remaining segments, so "a/b/c" leaves "b/c" for the
                        // recursive call.
                        for (int i = 1; i < names.Length; i++)
                        {
                            if (i > 1) newPath += "/";

                            newPath += names[i];
                        }

                        propList.AddRange(p.Properties.GetProperties(newPath));
                    }
                }
            }

            return propList;
        }

        /// <summary>
        /// Merges XML into this bag. Null, empty, or text that does not start with '&lt;' is
        /// ignored. Any parse or conversion exception is swallowed, and whatever was merged before
        /// it is kept.
        /// </summary>
        public void Deserialize(string xml)
        {
            if (string.IsNullOrEmpty(xml)) return;

            if (!xml.StartsWith("<")) return;

            try
            {
                System.Xml.Linq.XElement xmlProperties = System.Xml.Linq.XElement.Parse(xml);

                foreach (System.Xml.Linq.XElement el in xmlProperties.Elements())
                {
                    ConfigurationProperty p = new ConfigurationProperty();

                    p.Deserialize(el);

                    // The parsed name goes through the path lookup, so only the first property
                    // with that name is updated.
                    ConfigurationProperty foundProperty = this.GetProperty(p.Name);

                    if (foundProperty == null)
                    {
                        Add(p);
                    }
                    else
                    {
                        if (!foundProperty.IsMultiProperty)
                        {
                            // Only the value is taken. The existing property's SerializeAs, flags
                            // and description stay, and the setter converts the incoming text with
                            // that existing SerializeAs.
                            foundProperty.Value = p.Value;
                        }
                        else
                        {
                            // the property is multi-property... let's read from sub-properties


                            if (foundProperty.PropertyTemplate.Count > 0)
                            {
                                // we have templated items in subdata
                                foreach (ConfigurationProperty template in foundProperty.PropertyTemplate)
                                {
                                    // For each template, every incoming child named like the
                                    // template becomes a fresh clone of it, appended to the
                                    // existing children; none are removed. A multi-property
                                    // without templates ignores the incoming children.
                                    List<ConfigurationProperty> subProperties = p.Properties.GetProperties(template.Name);

                                    foreach (ConfigurationProperty subProperty in subProperties)
                                    {
                                        // found item, let's create it
                                        ConfigurationProperty newProp = template.Clone();
                                        // The clone is appended before its values are set. Its own
                                        // children are then filled by name from the incoming item.
                                        // A missing name gives null, which the setter coerces, for
                                        // example to 0 under Int.
                                        foundProperty.Properties.Add(newProp);

                                        newProp.Value = subProperty.Value;

                                        // let's read values of sub properties
                                        foreach (ConfigurationProperty subTemplateProp in newProp.Properties)
                                        {
                                            object value = subProperty.Properties.GetValue(subTemplateProp.Name);
                                            subTemplateProp.Value = value;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Wraps each property's XML in a PS element. An empty bag gives "&lt;PS&gt;&lt;/PS&gt;",
        /// which Deserialize reads back as no properties.
        /// </summary>
        public string Serialize(bool valuesOnly)
        {
            StringBuilder xml = new StringBuilder();

            xml.Append("<PS>");

            foreach (ConfigurationProperty p in this)
            {
                xml.Append(p.Serialize(valuesOnly));
            }

            xml.Append("</PS>");

            return xml.ToString();
        }
    }
}
