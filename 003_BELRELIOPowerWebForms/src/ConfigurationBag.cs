/*
 * Holds a list of named, typed configuration properties that can nest, and reads, writes, creates
 * and XML round-trips them by slash-separated path. Every lookup goes through GetProperties, which
 * matches names case-insensitively and recurses into each matching property's child bag, so the
 * typed getters, CreatePath and Deserialize's merge all share its first-match-in-list-order rule.
 * The typed getters never throw on a bad value and fall back to a default instead. Deserialize
 * merges parsed XML into properties already present, so a bag is usually filled with definitions
 * first and values second.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// A list in which several properties may share a name; order matters because lookups return
    /// the first match.
    /// </summary>
    public class ConfigurationBag : List<ConfigurationProperty>
    {
        /// <summary>
        /// Hides List.Add and just forwards to it, so the result is the same whichever static type
        /// the call is made through.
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
            // The path follows GetProperties, e.g. "form/title" gives the Value of the first
            // "title" found under any "form", searched in list order; a missing path gives null,
            // which the typed getters turn into their defaults.
            ConfigurationProperty prop = GetProperty(propName);

            if (prop == null) return null;

            return prop.Value;
        }

        public string[] GetStringArrayValue(string propName)
        {
            object o = GetValue(propName);

            if (o == null) return new string[] { };

            // Only an exact string[] is returned; any other type, including a single string,
            // yields an empty array rather than null.
            if (o.GetType() == typeof(string[])) return (string[])o;

            return new string[] { };
        }

        public int GetIntValue(string propName)
        {
            return GetIntValue(propName, 0);
        }

        public int GetIntValue(string propName, int defaultValue)
        {
            object o = GetValue(propName);

            if (o == null) return defaultValue;

            // A boxed int is returned directly; anything else goes through Convert.ToInt32 with no
            // culture given, so the string "12" gives 12 while "abc", or a value outside int
            // range, gives defaultValue.
            if (o.GetType() == typeof(int)) return (int)o;

            try
            {
                return Convert.ToInt32(o);
            }
            catch
            {
                return defaultValue;
            }
        }

        public double GetDoubleValue(string propName)
        {
            return GetDoubleValue(propName, 0);
        }

        /// <summary>
        /// Gets value of first property with the given name as double.
        /// </summary>
        /// <param name="propName"></param>
        /// <param name="defaultValue"></param>
        /// <returns></returns>
        public double GetDoubleValue(string propName, double defaultValue)
        {
            object o = GetValue(propName);

            if (o == null) return defaultValue;

            if (o.GetType() == typeof(double)) return (double)o;

            // Parsing with en-US makes "1.5" read as 1.5 whatever the server culture; a comma
            // counts as a thousands separator there, so "1,5" gives 15. Unparsable input returns
            // defaultValue.
            CultureInfo ci = new CultureInfo("en-US");

            try
            {
                return Convert.ToDouble(o, ci);
            }
            catch
            {
                return defaultValue;
            }
        }

        public bool GetBooleanValue(string propName, bool defaultValue)
        {
            object o = GetValue(propName);

            if (o == null) return defaultValue;

            // Non-bool values are compared as lowercased text, so "TRUE" gives true, while "yes",
            // "1" or a boxed int 1 fall through to defaultValue.
            if (o.GetType() == typeof(bool)) return (bool)o;

            // try to parse "true" and "false"
            if (o.ToString().ToLower(Utils.CI_US) == "true") return true;
            if (o.ToString().ToLower(Utils.CI_US) == "false") return false;

            return defaultValue;
        }

        public void SetValue(string propName, object value)
        {
            // Only this bag's own top-level names are matched, case-insensitively and without
            // splitting on '/'; a matching property keeps its SerializeAs and its Value setter
            // converts the new value to that type. With no match a new property is appended whose
            // initializer sets Value while SerializeAs is still the constructor's TypeOfString, so
            // the value is stored as given, and SerializeAs is then taken from its runtime type,
            // or TypeOfString for null.
            foreach (ConfigurationProperty cp in this)
            {
                if (cp.Name.ToLower(Utils.CI_US) == propName.ToLower(Utils.CI_US))
                {
                    cp.Value = value;
                    // Stops at the first match, so later properties with the same name are left
                    // unchanged.
                    return;
                }
            }

            // create new property, if not found
            this.Add(new ConfigurationProperty()
            {
                Name = propName,
                Value = value,
                SerializeAs = value == null ? SerializeAsValues.TypeOfString : GetSerializeAs(value)
            });
        }

        /// <summary>
        /// Creates a fixed path (complex property having only one value)
        /// usefull for betterish code, I guess
        /// </summary>
        /// <param name="path"></param>
        public void CreatePath(string path)
        {
            // The recursion ends here, because the call for the last segment passes an empty
            // subpath.
            if (string.IsNullOrEmpty(path)) return;

            // check if there's already defined something like that
            ConfigurationProperty found = GetProperty(path);

            // Nothing is created when the whole path already resolves.
            if (found != null) return;

            string[] dirs = path.Split(new char[] { '/' });

            // For "a/b/c", the first "a" is reused or appended, then the recursive call creates
            // "b/c" inside its child bag, one segment per level.
            found = GetProperty(dirs[0]);
            if (found == null)
            {
                found = new ConfigurationProperty() { Name = dirs[0] };
                Add(found);
            }

            string subpath = "";
            for (int i = 1; i < dirs.Length; i++)
            {
                if (subpath != "") subpath += "/";
                subpath += dirs[i];
            }

            found.Properties.CreatePath(subpath);
        }

        public string GetStringValue(string propName)
        {
            return GetStringValue(propName, "");
        }

        public string GetStringValue(string propName, string defaultValue)
        {
            object o = GetValue(propName);

            if (o == null) return defaultValue;

            if (o.GetType() == typeof(string)) return (string)o;

            // try to get in string form
            try
            {
                // Non-string values come back in their ToString form, e.g. a boxed int 5 gives
                // "5".
                return o.ToString();
            }
            catch 
            {
                return defaultValue;
            }
        }

        public ConfigurationProperty GetProperty(string path)
        {
            List<ConfigurationProperty> properties = GetProperties(path);
            
            if (properties.Count == 0) return null;

            return properties[0];
        }

        public List<ConfigurationProperty> GetProperties(string path)
        {
            List<ConfigurationProperty> propList = new List<ConfigurationProperty>();

            // An empty or null path gives an empty list; for the same reason a trailing slash such
            // as "a/" finds nothing, since the recursive call gets an empty path.
            if (string.IsNullOrEmpty(path)) return propList;

            string[] names = path.Split(new char[] { '/' });

            // Every matching name is followed, not just the first, so with two "a" entries each
            // holding a "b", "a/b" returns both b properties in list order.
            foreach (ConfigurationProperty p in this)
            {
                if (p.Name.ToLower(Utils.CI_US) == names[0].ToLower(Utils.CI_US))
                {
                    if (names.Length == 1)
                    {
                        propList.Add(p);
                    }
                    else
                    {
                        // let's look for subproperties
                        string newPath = "";
                        // Rejoins the remaining segments, e.g. "a/b/c" passes "b/c" to the child
                        // bag.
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

        public static SerializeAsValues GetSerializeAs(object value)
        {
            // value must be non-null because GetType is called on it, and SetValue checks this
            // first; any type not listed below, including string[] and long, maps to TypeOfString.
            SerializeAsValues serializeAs = SerializeAsValues.TypeOfString;

            if (value.GetType() == typeof(string)) serializeAs = SerializeAsValues.TypeOfString;
            else if (value.GetType() == typeof(Int32)) serializeAs = SerializeAsValues.TypeOfInt;
            else if (value.GetType() == typeof(double)) serializeAs = SerializeAsValues.TypeOfDouble;
            else if (value.GetType() == typeof(decimal)) serializeAs = SerializeAsValues.TypeOfDecimal;
            else if (value.GetType() == typeof(DateTime)) serializeAs = SerializeAsValues.TypeOfDateTime;
            else if (value.GetType() == typeof(bool)) serializeAs = SerializeAsValues.TypeOfBool;

            return serializeAs;
        }

        public void Deserialize(string xml)
        {
            if (string.IsNullOrEmpty(xml)) return;

            // Text not starting with '<', including text with leading whitespace, is ignored
            // without error.
            if (!xml.StartsWith("<")) return;

            // Any exception, such as from malformed XML, is swallowed, and properties merged
            // before the failure stay in place.
            try
            {
                // The root element's name is not checked; only its direct children are read, one
                // property each.
                System.Xml.Linq.XElement xmlProperties = System.Xml.Linq.XElement.Parse(xml);

                foreach (System.Xml.Linq.XElement el in xmlProperties.Elements())
                {
                    ConfigurationProperty p = new ConfigurationProperty();

                    p.Deserialize(el);

                    ConfigurationProperty foundProperty = this.GetProperty(p.Name);

                    if (foundProperty == null)
                    {
                        Add(p);
                    }
                    else
                    {
                        // An existing non-multi property keeps its own definition and takes only
                        // the parsed value, which its Value setter converts to the existing
                        // SerializeAs; the XML's other attributes are dropped.
                        if (!foundProperty.IsMultiProperty)
                        {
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
                                    // For each template in turn, every parsed child with the
                                    // template's name becomes a clone of that template appended to
                                    // the existing children, which are not cleared; with templates
                                    // A and B and XML items A1, B1, A2 the resulting order is A1,
                                    // A2, B1.
                                    List<ConfigurationProperty> subProperties = p.Properties.GetProperties(template.Name);

                                    foreach (ConfigurationProperty subProperty in subProperties)
                                    {
                                        // found item, let's create it
                                        ConfigurationProperty newProp = template.Clone();
                                        foundProperty.Properties.Add(newProp);

                                        newProp.Value = subProperty.Value;

                                        // let's read values of sub properties
                                        foreach (ConfigurationProperty subTemplateProp in newProp.Properties)
                                        {
                                            // A template child missing from the XML gets null,
                                            // which its Value setter turns into its type's empty
                                            // value, e.g. 0 for int or the current time for
                                            // DateTime.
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

        public string Serialize(bool valuesOnly)
        {
            StringBuilder xml = new StringBuilder();

            // Each property writes its own P element; valuesOnly is passed down so properties with
            // neither a value nor children drop out.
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
