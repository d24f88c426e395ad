/*
 * Defines one typed configuration property: a name, a value converted to the type named by
 * SerializeAs, editor metadata, a bag of child properties and a bag of templates that
 * multi-properties clone to create children. The Value setter converts at assignment time, so
 * SerializeAs has to be set before Value, which Deserialize and Clone both do. Serialize and
 * Deserialize map a property to a P element with attributes and nested PS and PT lists, recursing
 * through children and templates. SerializationHelper converts between the enum and short names
 * such as "Int".
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;
using System.Xml.Linq;

namespace BELRELIO.PowerWebForms
{
    public class ConfigurationProperty
    {
        private string _Name;

        private string _Description;

        private SerializeAsValues _SerializeAs;

        private string _StaticValues;

        private bool _Multiline;

        private object _Value;

        private bool _IsRequired;

        private bool _IsMultiProperty;

        /// <summary>
        /// Both bags are created on first access through their getters, so Properties and
        /// PropertyTemplate never return null.
        /// </summary>
        private ConfigurationBag _Properties;

        private ConfigurationBag _PropertyTemplate;

        public string Name
        {
            get 
            {
                return _Name;                
            }
            set 
            { 
                _Name = value;
            }
        }

        /// <summary>
        /// ScriptIgnore keeps this out of JavaScriptSerializer output; of the public properties
        /// only Name, Value and Properties are left in it.
        /// </summary>
        [System.Web.Script.Serialization.ScriptIgnore]
        public string Description
        {
            get 
            {
                return _Description;
            }
            set
            {
                _Description = value;
            }
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        public SerializeAsValues SerializeAs
        {
            get 
            {
                return _SerializeAs;
            }
            set
            {
                _SerializeAs = value;
            }
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        public string StaticValues
        {
            get
            {
                return _StaticValues;
            }
            set
            {
                _StaticValues = value;
            }
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        public bool Multiline
        {
            get
            {
                return _Multiline;
            }
            set
            {
                _Multiline = value;
            }
        }
        
        public object Value
        {
            get 
            {
                return _Value;                
            }
            set 
            {
                // The conversion uses the SerializeAs in effect at assignment; changing
                // SerializeAs later does not reconvert the stored value, and a type not handled
                // below is stored unchanged.
                CultureInfo ci = new CultureInfo("en-US");

                object val = value;

                if (SerializeAs == SerializeAsValues.TypeOfString)
                {
                    // String properties store the value as given, without calling ToString, so an
                    // int assigned here stays an int.
                    val = value;
                }
                else if (SerializeAs == SerializeAsValues.TypeOfInt)
                {
                    if (value == null || value.ToString() == "")
                    {
                        val = 0;
                    }
                    else
                    {
                        try
                        {
                            // Empty or unconvertible input becomes 0; a double is rounded to even,
                            // so 2.5 gives 2 and 3.5 gives 4.
                            val = Convert.ToInt32(value, ci);
                        }
                        catch (Exception)
                        {
                            val = 0;
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDouble)
                {
                    if (value == null || value.ToString() == "")
                    {
                        val = 0.0;
                    }
                    else
                    {
                        try
                        {
                            // Parsed with en-US, so "1.5" gives 1.5; empty or failing input gives
                            // 0.0.
                            val = Convert.ToDouble(value, ci);
                        }
                        catch (Exception)
                        {
                            val = 0.0;
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDecimal)
                {
                    if (value == null || value.ToString() == "")
                    {
                        val = decimal.Zero;
                    }
                    else
                    {
                        try
                        {
                            // Same rules as double, with decimal.Zero as the fallback.
                            val = Convert.ToDecimal(value, ci);
                        }
                        catch (Exception)
                        {
                            val = decimal.Zero;
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDateTime)
                {
                    if (value == null || value.ToString() == "")
                    {
                        // Empty or unparsable dates fall back to the current local time; parsing
                        // uses the current culture, not en-US.
                        val = DateTime.Now;
                    }
                    else
                    {
                        try
                        {
                            val = Convert.ToDateTime(value);
                        }
                        catch (Exception)
                        {
                            val = DateTime.Now;
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfBool)
                {
                    if (value == null || value.ToString() == "")
                    {
                        // Empty input leaves the value null rather than false, so Serialize writes
                        // no Value attribute and DisplayValue shows an empty string.
                        val = null;
                    }
                    else
                    {
                        try
                        {
                            // Convert.ToBoolean accepts "true" or "false" in any case and treats
                            // non-zero numbers as true; other text such as "yes" becomes false.
                            val = Convert.ToBoolean(value);
                        }
                        catch (Exception)
                        {
                            val = false;
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfStringArray)
                {
                    List<string> lst = new List<string>();

                    try
                    {
                        // Null, or any value that is neither an array nor a string, yields an
                        // empty array. An array is copied into a new one, so the caller's array is
                        // not kept; an element that is not a string ends the copy there through
                        // the catch, keeping earlier elements.
                        if (value is Array)
                        {
                            foreach (string sVal in (value as Array))
                            {
                                lst.Add(sVal);
                            }
                        }
                        else if (value is string)
                        {
                            // "a;b" gives ["a","b"], and the empty string gives a one-element
                            // array holding "", not an empty array.
                            string[] vals = (value as string).Split(new char[] { ';' });
                            lst.AddRange(vals);
                        }
                    }
                    catch (Exception)
                    {
                    }

                    val = lst.ToArray();
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDoubleArray)
                {
                    List<double> lst = new List<double>();

                    try
                    {
                        if (value is Array)
                        {
                            foreach (object oVal in (value as Array))
                            {
                                // An unconvertible array element ends the loop through the catch,
                                // keeping the doubles read before it.
                                lst.Add(Convert.ToDouble(oVal, ci));
                            }
                        }
                        else if (value is string)
                        {
                            string[] vals = (value as string).Split(new char[] { ';' });

                            foreach(string s in vals)
                            {
                                double d = 0.0;

                                // Bad items are skipped one at a time, so "1.5;x;2" gives [1.5,
                                // 2]; NumberStyles.Number allows thousands separators, so "1,5"
                                // reads as 15.
                                if (double.TryParse(s, NumberStyles.Number, ci, out d))
                                {
                                    lst.Add(d);
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }

                    val = lst.ToArray();
                }

                _Value = val;
            }
        }
       
        [System.Web.Script.Serialization.ScriptIgnore]
        public string DisplayValue
        {
            get
            {
                // Text shown to users: dates as yyyy-MM-dd HH:mm:ss, doubles and double arrays in
                // en-US form, arrays joined with ';', null as empty, and every other type,
                // including decimal and bool, through its own ToString.
                if (this.Value == null)
                {
                    return "";
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDateTime)
                {
                    return ((DateTime)Value).ToString("yyyy-MM-dd HH:mm:ss", new CultureInfo("en-US"));
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDouble)
                {
                    CultureInfo ci = new CultureInfo("en-US");

                    return ((double)Value).ToString(ci);
                }
                else if (SerializeAs == SerializeAsValues.TypeOfStringArray)
                {
                    string val = "";

                    try
                    {
                        foreach (string sVal in (string[])Value)
                        {
                            if (val != "") val += ";";

                            val += sVal;
                        }
                    }
                    catch { }

                    return val;
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDoubleArray)
                {
                    CultureInfo ci = new CultureInfo("en-US");
                    string val = "";

                    try
                    {
                        foreach (double dVal in (double[])Value)
                        {
                            if (val != "")
                            {
                                val += ";";                                
                            }
                            val += dVal.ToString(ci);
                        }
                    }
                    catch { }

                    return val;
                }
                else
                {
                    return this.Value.ToString();
                }
            }
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        public bool IsRequired
        {
            get
            {
                return _IsRequired;
            }
            set
            {
                _IsRequired = value;
            }
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        public bool IsMultiProperty
        {
            get
            {
                return _IsMultiProperty;
            }
            set
            {
                _IsMultiProperty = value;
            }
        }

        public ConfigurationBag Properties
        {
            get 
            {
                if (_Properties == null) _Properties = new ConfigurationBag();

                return _Properties;
            }
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        public ConfigurationBag PropertyTemplate
        {
            get
            {
                if (_PropertyTemplate == null) _PropertyTemplate = new ConfigurationBag();

                return _PropertyTemplate;
            }
        }

        public ConfigurationProperty()
        {
            this.Name = "";
            // Value is assigned before SerializeAs, so the empty string passes through the setter
            // under the field's initial enum value; SerializeAs is then set to TypeOfString
            // without reconverting it.
            this.Value = "";
            this.SerializeAs = SerializeAsValues.TypeOfString;
            this.Description = "";
        }

        public string Serialize(bool valuesOnly)
        {
            // value stays empty for a null Value, which later means no Value attribute is written.
            string value = "";            

            if (this.Value != null)
            {
                CultureInfo ci = new CultureInfo("en-US");

                if (SerializeAs == SerializeAsValues.TypeOfString)
                {
                    value = Value.ToString();
                }
                else if (SerializeAs == SerializeAsValues.TypeOfInt)
                {
                    if (this.Value == null || this.Value.ToString() == "")
                    {
                        value = "0";
                    }
                    else
                    {
                        try
                        {
                            // The cast needs a boxed int; any other stored type falls back to "0".
                            value = ((int)this.Value).ToString();
                        }
                        catch (Exception)
                        {
                            value = "0";
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDouble)
                {
                    if (this.Value == null || this.Value.ToString() == "")
                    {
                        value = "0.0";
                    }
                    else
                    {
                        try
                        {
                            // en-US keeps '.' as the decimal mark, so the Value setter reads the
                            // text back the same way.
                            value = ((double)this.Value).ToString(ci);
                        }
                        catch (Exception)
                        {
                            value = "0.0";
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDecimal)
                {
                    if (this.Value == null || this.Value.ToString() == "")
                    {
                        value = "0.0";
                    }
                    else
                    {
                        try
                        {
                            value = ((decimal)this.Value).ToString(ci);
                        }
                        catch (Exception)
                        {
                            value = "0.0";
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDateTime)
                {
                    if (this.Value == null || this.Value.ToString() == "")
                    {
                        value = "";
                    }
                    else
                    {
                        try
                        {
                            // A fixed 24-hour pattern with the en-US culture, so the text does not
                            // depend on server settings.
                            value = ((DateTime)this.Value).ToString("yyyy-MM-dd HH:mm:ss", 
                                new CultureInfo("en-US"));
                        }
                        catch (Exception)
                        {
                            value = "";
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfBool)
                {
                    if (this.Value == null || this.Value.ToString() == "")
                    {
                        value = "";
                    }
                    else
                    {
                        try
                        {
                            // bool.ToString gives "True" or "False", which Convert.ToBoolean reads
                            // back.
                            value = ((bool)this.Value).ToString();
                        }
                        catch (Exception)
                        {
                            value = "False";
                        }
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfStringArray)
                {
                    value = "";

                    try
                    {
                        // Items are joined with ';', the separator the Value setter splits on, so
                        // an item that itself contains ';' comes back as two items.
                        foreach (string sVal in (string[])Value)
                        {
                            if (value != "") value += ";";

                            value += sVal;
                        }
                    }
                    catch(Exception)
                    {
                        value = "";
                    }
                }
                else if (SerializeAs == SerializeAsValues.TypeOfDoubleArray)
                {
                    value = "";

                    try
                    {
                        foreach (double dVal in (double[])Value)
                        {
                            if (value != "") value += ";";

                            value += dVal.ToString(ci);
                        }
                    }
                    catch 
                    {
                        value = "";
                    }
                }
            }
            
            // In valuesOnly mode a property with no value text and no children is left out
            // entirely; one with children is still written so their values are kept.
            if (valuesOnly && string.IsNullOrEmpty(value) && this.Properties.Count == 0) return "";

            // build XML
            StringBuilder xml = new StringBuilder();            

            xml.Append("<P ");
            // Name is always written and the type and editor attributes only outside valuesOnly;
            // IsMultiProperty appears only when true and StaticValues only when non-empty, and
            // Deserialize reads a missing one as false or empty.
            xml.Append("Name=\"" + Utils.ClearXml(Name) + "\" ");
            // SerializeAs is written in short form, e.g. TypeOfInt becomes "Int", which
            // GetSerializeAsValue turns back into the enum.
            if (!valuesOnly) xml.Append("SerializeAs=\"" + Utils.ClearXml(SerializationHelper.GetDisplayString(SerializeAs)) + "\" ");
            if (!valuesOnly) xml.Append("Multiline=\"" + (Multiline ? "True" : "False") + "\" ");
            if (!valuesOnly) xml.Append("IsRequired=\"" + (IsRequired ? "True" : "False") + "\" ");
            if (!valuesOnly && IsMultiProperty) xml.Append("IsMultiProperty=\"" + (IsMultiProperty ? "True" : "False") + "\" ");
            if (!valuesOnly && !string.IsNullOrEmpty(StaticValues)) xml.Append("StaticValues=\"" + Utils.ClearXml(StaticValues) + "\" ");
            // CRLF and CR are first normalised to LF, then each LF is written as the two
            // characters backslash and n, so the attribute holds one line; Deserialize undoes this
            // only when Multiline is set.
            if (Multiline) value = value.Replace("\r\n", "\n").Replace("\r", "\n").Replace("\n", "\\n");
            // With no Value attribute, Deserialize falls back to the element's text, which
            // Serialize never writes, so the value reads back as empty and the setter converts
            // that.
            if (!string.IsNullOrEmpty(value)) xml.Append("Value=\"" + Utils.ClearXml(value) + "\" ");
            xml.Append(" >");

            // Children go inside a PS element, each written with the same valuesOnly flag.
            if (this.Properties.Count > 0)
            {
                xml.Append("<PS>");

                foreach (ConfigurationProperty cp in this.Properties)
                {
                    xml.Append(cp.Serialize(valuesOnly));
                }

                xml.Append("</PS>");
            }

            // Templates are left out of valuesOnly output and otherwise written in full inside PT.
            if(!valuesOnly && this.PropertyTemplate.Count > 0)
            {
                xml.Append("<PT>");

                foreach (ConfigurationProperty cp in this.PropertyTemplate)
                {
                    xml.Append(cp.Serialize(false));
                }

                xml.Append("</PT>");
            }

            xml.Append("</P>");

            return xml.ToString();            
        }
        
        public void Deserialize(XElement element)
        {
            // Each attribute is reset to its default before reading, so a missing attribute never
            // keeps an earlier value; boolean attributes are true only for the text "true" in any
            // case.
            this.Name = "";
            if (element.Attribute("Name") != null) this.Name = element.Attribute("Name").Value;
            
            this.SerializeAs = SerializeAsValues.TypeOfString;
            // SerializeAs is read before Value is assigned so that the value is converted to the
            // declared type.
            if (element.Attribute("SerializeAs") != null) this.SerializeAs = SerializationHelper.GetSerializeAsValue(element.Attribute("SerializeAs").Value);
            
            string sValue = element.Value;
            if (element.Attribute("Value") != null) sValue = element.Attribute("Value").Value;
            
            this.IsRequired = false;
            if (element.Attribute("IsRequired") != null) this.IsRequired = element.Attribute("IsRequired").Value.ToLower(Utils.CI_US) == "true";

            this.IsMultiProperty = false;
            if (element.Attribute("IsMultiProperty") != null) this.IsMultiProperty = element.Attribute("IsMultiProperty").Value.ToLower(Utils.CI_US) == "true";

            this.StaticValues = "";
            if (element.Attribute("StaticValues") != null) this.StaticValues = element.Attribute("StaticValues").Value;

            this.Multiline = false;
            if (element.Attribute("Multiline") != null) this.Multiline = element.Attribute("Multiline").Value.ToLower(Utils.CI_US) == "true";
            // Turns the backslash-n pairs written by Serialize back into line breaks before the
            // value is converted.
            if (this.Multiline) sValue = sValue.Replace("\\n", "\n");

            this.Value = sValue;            

            // check sub items
            XElement subElement = element.Element("PS");
            // Both the short names PS and PT and the long names Properties and PropertyTemplate
            // are accepted; parsed children are appended to whatever the bags already hold.
            if (subElement == null) subElement = element.Element("Properties");
            if(subElement != null)
            {
                foreach (XElement subEl in subElement.Elements())
                {
                    ConfigurationProperty cp = new ConfigurationProperty();

                    cp.Deserialize(subEl);

                    this.Properties.Add(cp);
                }
            }            

            // check templates
            subElement = element.Element("PT");
            if (subElement == null) subElement = element.Element("PropertyTemplate");
            if (subElement != null)
            {
                foreach (XElement subEl in subElement.Elements())
                {
                    ConfigurationProperty cp = new ConfigurationProperty();

                    cp.Deserialize(subEl);

                    this.PropertyTemplate.Add(cp);
                }
            }            
        }

        public ConfigurationProperty Clone()
        {
            // The initializer sets SerializeAs before Value, so the copied value passes through
            // the setter under the right type; array values are copied into new arrays there,
            // while other values are shared by reference. Children and templates are cloned
            // recursively below.
            ConfigurationProperty property = new ConfigurationProperty()
            {
                Name = Name,
                SerializeAs = SerializeAs,
                IsRequired = IsRequired,
                IsMultiProperty = IsMultiProperty,
                Value = Value,
                StaticValues = StaticValues,
                Description = Description,
                Multiline = Multiline
            };

            foreach (ConfigurationProperty subProp in this.Properties)
            {
                property.Properties.Add(subProp.Clone());
            }

            foreach (ConfigurationProperty subProp in this.PropertyTemplate)
            {
                property.PropertyTemplate.Add(subProp.Clone());
            }

            return property;
        }

        /// <summary>
        /// Adds a child property (called via webservice)
        /// </summary>
        /// <returns></returns>
        public List<ConfigurationProperty> AddChild()
        {
            List<ConfigurationProperty> added = new List<ConfigurationProperty>();

            // Only a multi-property gets children; otherwise the returned list is empty and
            // nothing changes. With templates, each call appends one clone of every template, so
            // two templates add two properties; without templates a single string property named
            // "New" is added. The returned list holds the same instances that were added.
            if (IsMultiProperty)
            {
                // let's check how we should add it
                if (this.PropertyTemplate.Count > 0)
                {
                    // clone template if there's more than one
                    foreach (ConfigurationProperty p in this.PropertyTemplate)
                    {
                        ConfigurationProperty np = p.Clone();
                        added.Add(np);
                        this.Properties.Add(np);
                    }
                }
                else
                {
                    // create simple one

                    ConfigurationProperty np = new ConfigurationProperty()
                    {
                        Name = "New",
                        SerializeAs = SerializeAsValues.TypeOfString
                    };

                    added.Add(np);
                    this.Properties.Add(np);
                }
            }            

            return added;
        }
    }

    public class SerializationHelper
    {        
        /// <summary>
        /// The short type names GetSerializeAsValue accepts, one for each of the eight types the
        /// Value setter converts.
        /// </summary>
        public static string[] SerializeAsValuesDataSource = new string[] 
        {
            "String", 
            "Int",
            "Double",
            "Decimal",
            "DateTime",
            "Bool",
            "StringArray",
            "DoubleArray"
        };

        public static SerializeAsValues GetSerializeAsValue(string value)
        {
            SerializeAsValues val = SerializeAsValues.TypeOfString;

            try
            {
                // make string array from enum, then try to parse
                val = (SerializeAsValues)Enum.Parse(typeof(SerializeAsValues), "TypeOf" + value, true);
            }
            catch { }

            return val;
        }

        public static string GetDisplayString(SerializeAsValues value)
        {
            // The inverse of GetSerializeAsValue, e.g. TypeOfDoubleArray gives "DoubleArray".
            return value.ToString().Replace("TypeOf", "");
        }
    }
}
