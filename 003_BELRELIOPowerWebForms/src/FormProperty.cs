/*
 * Models named form properties and a list of them with lookup by name. A property has a Name, an
 * optional Formula, an optional StaticValue, a runtime Value, and a Dirty counter whose writes are
 * locked. The XElement constructor reads the same three attributes that Serialize writes into a
 * <Property> element. Value and Dirty are not part of that XML, so they do not survive a round
 * trip. FormPropertyCollection finds properties by name ignoring case, and setting the value of an
 * unknown name appends a new property.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using System.Web.Script.Serialization;

namespace BELRELIO.PowerWebForms
{
#region FormProperty

    public class FormProperty
    {
        /// <summary>
        /// Lock object for the Dirty setter only; the getter reads _Dirty without taking it.
        /// </summary>
        object locker = new object();
        private const string _DefaultName = "@Property";
        private string _Name;
        private string _Formula;
        private string _StaticValue;
        /// <summary>
        /// Starts at 1, so a new property reports IsDirty until Dirty is set to 0.
        /// </summary>
        private int _Dirty = 1;

        private object _Value;

        [ScriptIgnore]
        public int Dirty
        {
            get
            {
                return _Dirty;
            }
            set
            {
                // Negative values are clamped, so setting -3 stores 0 and a counter decremented
                // too far stays at 0.
                lock (locker)
                {
                    _Dirty = value;
                    if (_Dirty < 0)
                        _Dirty = 0;
                }
            }
        }

        [ScriptIgnore]
        public bool IsBusy { get; set; }
        
        [ScriptIgnore]
        public bool IsDirty
        {
            get
            {
                return Dirty > 0;
            }
        }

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
        public string Formula
        {
            get
            {
                return _Formula;
            }
            set
            {
                _Formula = value;
            }
        }
        public string StaticValue
        {
            get
            {
                return _StaticValue;
            }
            set
            {
                _StaticValue = value;
            }
        }
        public object Value
        {
            get
            {
                return _Value;
            }
            // Skips the write when the new value Equals the old one, and when both are null. The
            // setter never touches Dirty.
            set
            {
                if (_Value == null && value == null)
                    return;

                if (_Value == null && value != null)
                {
                    _Value = value;
                    return;
                }

                if (_Value.Equals(value))
                    return;

                _Value = value;
            }
        }

        public bool IsCalculated
        {
            get
            {
                // Any non-empty Formula marks the property as calculated, even if StaticValue is
                // also set.
                return !string.IsNullOrEmpty(Formula);
            }
        }
        public FormProperty()
        {
        }

        public FormProperty(System.Collections.Generic.IEnumerable<FormProperty> existingItems)
        {
            int i = 1;
            while (existingItems.Any(x => x.Name.Equals(DefaultName(i))))
                i++;
            Name = DefaultName(i);
        }

        /// <summary>
        /// Only attributes that are present are read, and missing ones leave the field null.
        /// </summary>
        public FormProperty(XElement ws)
        {
            if (ws.Attribute("Name") != null)
                Name = ws.Attribute("Name").Value ?? "";
            if (ws.Attribute("Formula") != null)
                Formula = ws.Attribute("Formula").Value ?? "";
            if (ws.Attribute("StaticValue") != null)
                StaticValue = ws.Attribute("StaticValue").Value ?? "";
        }

        /// <summary>
        /// Writes only non-empty attributes, each escaped by Utils.ClearXml. A property with just a
        /// name gives &lt;Property Name="X"  /&gt; followed by a newline.
        /// </summary>
        public string Serialize()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("<Property ");
            if (!string.IsNullOrEmpty(Name))
                sb.Append("Name=\"" + Utils.ClearXml(Name) + "\" ");
            if (!string.IsNullOrEmpty(Formula))
                sb.Append("Formula=\"" + Utils.ClearXml(Formula) + "\" ");
            if (!string.IsNullOrEmpty(StaticValue))
                sb.Append("StaticValue=\"" + Utils.ClearXml(StaticValue) + "\" ");
            sb.Append(" />\n");
            return sb.ToString();
        }

        public bool IsDepedentOn(string parameter)
        {
            return FormulaHelper.FormulaContainsParameter(Formula, parameter);
        }

        private static string DefaultName(int index)
        {
            return string.Format("{0}{1}", _DefaultName, index);
        }
    }
#endregion
#region FormPropertyCollection
    public class FormPropertyCollection
        : System.Collections.Generic.List<FormProperty>
    {
        public event FormPropertyValueChangedEventHandler FormPropertyValueChanged;

        /// <summary>
        /// Scans linearly and returns the first property whose name matches after lowercasing both
        /// names with US culture rules; it returns null when there is none.
        /// </summary>
        public FormProperty GetProperty(string name)
        {
            foreach (FormProperty prop in this)
            {
                if (prop.Name.ToLower(Utils.CI_US) == name.ToLower(Utils.CI_US))
                {
                    return prop;
                }
            }
            return null;
        }
        /// <summary>
        /// For an unknown name, the FormProperty(this) constructor first assigns a free default
        /// name, and the initializer then replaces it with propName. The value is stored without
        /// raising FormPropertyValueChanged.
        /// </summary>
        public void SetPropertyValue(string propName, object value)
        {
            FormProperty prop = GetProperty(propName);
            if (prop == null)
            {
                Add(new FormProperty(this) { Name = propName, Formula = null, Value = value });
                return;
            }
            prop.Value = value;
        }
        public object GetPropertyValue(string propName)
        {
            FormProperty prop = GetProperty(propName);
            if (prop == null)
            {
                return null;
            }
            return prop.Value;
        }
        /// <summary>
        /// Forwards straight to List.Add with no duplicate-name check.
        /// </summary>
        public void Add(FormProperty prop)
        {
            base.Add(prop);
        }

        public delegate void FormPropertyValueChangedEventHandler(object sender, FormProperty prop);
    }
    #endregion
}
