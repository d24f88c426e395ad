using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Xml.Linq;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Taxonomy;
using BELRELIO.PowerWebForms.Services;

namespace BELRELIO.PowerWebForms
{
    // Defines the structure of a Field in a SharePoint list. This structure is used in other structures in this module to represent various parts of a list.
    public class Field
    {
        // The ID of the field, in Microsoft GUID format
        private string _ID = null;
        /// <summary>
        /// Stored and returned in upper case using US culture, so IDs compare the same under any
        /// thread culture. Null is stored as "" and reads back as "".
        /// </summary>
        [XmlAttribute]
        public string ID
        {
            get
            {
                if (_ID == null) return "";
                return _ID.ToUpper(Utils.CI_US);
            }
            set
            {
                if (value == null) _ID = "";
                else
                    _ID = value.ToUpper(Utils.CI_US);
            }
        }

        // The type of the field - corresponds to the well known (in Sharepoint sense) field types.
        // see http://msdn.microsoft.com/en-us/library/ms442844.aspx for all types
        [XmlAttribute]
        public string Type { get; set; }

        // If true, the user cannot change the value of the field in the UI
        [XmlAttribute]
        public bool ReadOnly { get; set; }

        // True if the user should not see the field in the UI
        [XmlAttribute]
        public bool Hidden { get; set; }

        // The "friendly"  field name, displayed on the UI as the label of the field
        [XmlAttribute]
        public string DisplayName { get; set; }

        // Description of the field fileld provided by the data analyst that created the list
        [XmlElement]
        public string Description { get; set; }

        // Internal name of the field - before MOSS was tied with Sharepoint, the internal name was automatically replaces spaces with _x0020_
        [XmlAttribute]
        public string Name { get; set; }

        // Category name used to organize fields in a list
        [XmlAttribute]
        public string Group { get; set; }

        // Used mostly for string/url fields to specify the format ot the data
        // for string/umilti-line text fields : RichText, PlainText, Enchanced
        // for URL fields : "Hyperlink", "Image"
        [XmlAttribute]
        public string Format { get; set; }

        // For number fields, true if the number is displayed in percentage format
        [XmlAttribute]
        public bool Percentage { get; set; }
      
        // If true, the field is required in the UI and cannot be left empty
        [XmlAttribute]
        public bool Required { get; set; }

        // For lookup fields, the reference list ID
        [XmlAttribute]
        public string LookupListId { get; set; }

        // For lookup fields, the name of the lookup column (in most cases ID)
        [XmlAttribute]
        public string LookupShowField { get; set; }

        // For user fields
        [XmlAttribute]
        public string UserSelectionMode { get; set; }

        // For user fields
        [XmlAttribute]
        public string UserSelectionScope { get; set; }

        // for choice and multichoice fields, true if the field supports users supplying additional values beyond the predefined ones
        [XmlAttribute]
        public bool FillInChoices
        {
            get;
            set;
        }

        /// <summary>
        /// For multi-line text fields. RichTextMode holds the SPRichTextMode enum name.
        /// </summary>
        [XmlAttribute]
        public bool RichText { get; set; }

        [XmlAttribute]
        public string RichTextMode { get; set; }

        // Default value that will be used for new list items
        [XmlAttribute]
        public string DefaultValue { get; set; }

        // For choice/multichoice fields, the possible values
        [XmlArray]
        public string[] Choices { get; set; }

        // For lookup/user fields, true if the field allows multiple values
        [XmlAttribute]
        public bool AllowMultiple { get; set; }

        // For lookup/user/multichoics fileds, true if the field allows new values to be added to the previous ones, 
        // false if a new set of values will replace the old ones
        [XmlAttribute]
        public bool AppendText { get; set; }

        // for taxonomy fields, the ID of the term set
        // the ID is of the format ({00000000-0000-0000-0000-000000000000}=F43BE2E9-3D87-44E9-9193-909AEA083657;
        [XmlAttribute]
        public string TermSetId { get; set; }

        // Specifies the term set node that new values should be created under if the taxonomy control is updatable
        // There is only ever one term selectable per taxonomy field control
        [XmlAttribute]
        public string AnchorId { get; set; }

        // For taxonomy fields, specifies the field where the term ids are to be stored
        [XmlAttribute]
        public string TaxonomyHiddenFieldId { get; set; }

        // True if this taxonomy field is for taggin terms, false otherwise
        [XmlAttribute]
        public bool IsTaxonomyKeyword { get; set; }

        // True if this taxonomy field supports term tagging (new terms can be defined/created from within the field UI)
        [XmlAttribute]
        public bool TermsForTagging { get; set; }

        // True if the full path of the term is displayed in the taxonomy field, false if on;ly the leafterm is displayed
        [XmlAttribute]
        public bool IsPathRendered { get; set; }

        /// <summary>
        /// Set only when the schema Type is BusinessData, otherwise null.
        /// </summary>
        public BDCField BDCField { get; set; }

        #region C'Tors

        /// <summary>
        /// Parameterless constructor that XmlSerializer needs to read a Field back.
        /// </summary>
        public Field() { }

        public Field(SPField field)
        {
            // The schema XML is parsed once and reused for the type name, the URL format and the
            // taxonomy properties.
            XElement fieldXml = XElement.Parse(field.SchemaXml);

            // Taken from the schema so custom type names such as TaxonomyFieldType arrive as text.
            // The Type attribute must be present, or this throws.
            Type = fieldXml.Attribute("Type").Value ?? "";

            // Case-insensitive match with US culture.
            if (Type.ToLower(Utils.CI_US) == "BusinessData".ToLower(Utils.CI_US))
            {
                this.BDCField = new BDCField(field);
            }

            // display name
            DisplayName = field.Title;

            // internal name
            Name = field.InternalName;

            // description
            Description = field.Description;

            // default value
            DefaultValue = field.DefaultValue;

            // choices
            if ((field as SPFieldChoice) != null)
            {
                List<string> vals = new List<string>();
                SPFieldMultiChoice ch = (field as SPFieldChoice);

                foreach (string rec in ch.Choices)
                {
                    vals.Add(rec);
                }
                Choices = vals.ToArray();
                this.FillInChoices = ch.FillInChoice;
            }

            // choices are for multichoices
            if ((field as SPFieldMultiChoice) != null)
            {
                List<string> vals = new List<string>();
                SPFieldMultiChoice ch = (field as SPFieldMultiChoice);

                foreach (string rec in ch.Choices)
                {
                    vals.Add(rec);
                }
                Choices = vals.ToArray();
                this.FillInChoices = ch.FillInChoice;
            }

            // this is for URL fields, which can have different formats
            if ((field as SPFieldUrl) != null)
            {
                // Hyperlink is the default when the schema gives no Format.
                Format = "Hyperlink";

                // set the format, if it's specified, in the xml
                if (fieldXml.Attribute("Format") != null)
                {
                    Format = fieldXml.Attribute("Format").Value;
                }
                            
            }

            Group = field.Group;

            // Computed fields are always reported as hidden, whatever their own Hidden flag says.
            Hidden = field.Hidden || field.Type == SPFieldType.Computed;            

            // ID
            ID = "{" + field.Id.ToString() + "}";

            // when we ha a lkookup field
            if ((field as SPFieldLookup) != null)
            {
                SPFieldLookup lField = (field as SPFieldLookup);

                // Empty when the field names no lookup list. A bare ID gets braces added and every
                // ID is upper-cased, so both forms end up as "{...}" in upper case.
                this.LookupListId = "";
                if (!string.IsNullOrEmpty(lField.LookupList))
                {
                    if (!lField.LookupList.StartsWith("{"))
                        this.LookupListId = "{" + lField.LookupList.ToUpper(Utils.CI_US) + "}";
                    else this.LookupListId = lField.LookupList.ToUpper(Utils.CI_US);
                }
                LookupShowField = lField.LookupField;
                this.AllowMultiple = lField.AllowMultipleValues;
            }

             
            // parameters for number fields
            if ((field as SPFieldNumber) != null)
            {
                SPFieldNumber n = (field as SPFieldNumber);
                this.Percentage = n.ShowAsPercentage;
            }

            // read only
            ReadOnly = field.ReadOnlyField;

            // required
            Required = field.Required;

            #region multiline text properties
            // parameters for text fields
            if ((field as SPFieldMultiLineText) != null)
            {
                SPFieldMultiLineText tf = (field as SPFieldMultiLineText);

                RichText = tf.RichText;
                // Enum name as text, for example "Compatible" or "FullHtml".
                RichTextMode = tf.RichTextMode.ToString();
                
                this.AppendText = tf.AppendOnly;
            }
            #endregion

            // parameters for user fields
            if ((field as SPFieldUser) != null)
            {
                SPFieldUser u = (field as SPFieldUser);
                this.UserSelectionMode = u.SelectionMode.ToString();
                // The SelectionGroup integer written as text.
                this.UserSelectionScope = u.SelectionGroup.ToString();

                this.AllowMultiple = u.AllowMultipleValues;
            }

            #region taxonomy properties
            // Covers single and multi-value taxonomy fields. The comparison ignores case.
            if (Type.ToLower(Utils.CI_US) == "taxonomyfieldtype" || Type.ToLower(Utils.CI_US) == "taxonomyfieldtypemulti")
            {
                // Without Customization or ArrayOfProperty, the taxonomy members keep their
                // defaults of null or false.
                XElement customization = fieldXml.Element("Customization");
                if (customization != null)
                {
                    XElement arrayOfProperty = customization.Element("ArrayOfProperty");
                    if (arrayOfProperty != null)
                    {
                        // Properties are read in document order, so a repeated name keeps its last
                        // value.
                        foreach (XElement property in arrayOfProperty.Elements("Property"))
                        {
                            XElement propName = property.Element("Name");
                            if (propName != null && propName.Value == "TermSetId")
                            {
                                XElement propValue = property.Element("Value");
                                if (propValue != null)
                                {
                                    TermSetId = propValue.Value;
                                }
                            }


                            if (propName != null && propName.Value == "AnchorId")
                            {
                                XElement propValue = property.Element("Value");
                                if (propValue != null)
                                {
                                    AnchorId = propValue.Value;
                                    // An anchor equal to the text of Guid.Empty means no anchor
                                    // and is stored as "". This is an exact string comparison.
                                    if (AnchorId == new Guid().ToString())
                                    {
                                        AnchorId = "";
                                    }
                                }
                            }
                            // IsPathRendered, TextField and IsKeyword form one else-if chain. Each
                            // Property has one name, so at most one branch matches either way.
                            if (propName != null && propName.Value == "IsPathRendered")
                            {
                                XElement propValue = property.Element("Value");
                                if (propValue != null)
                                {
                                    // Any text other than "true", ignoring case, gives false.
                                    IsPathRendered = propValue.Value.ToLower(Utils.CI_US) == "true";
                                }
                            }
                            else if (propName != null && propName.Value == "TextField")
                            {
                                XElement propValue = property.Element("Value");
                                if (propValue != null)
                                {
                                    TaxonomyHiddenFieldId = propValue.Value;
                                }
                            }
                            else if (propName != null && propName.Value == "IsKeyword")
                            {
                                XElement propValue = property.Element("Value");
                                if (propValue != null)
                                {
                                    IsTaxonomyKeyword = propValue.Value.ToLower(Utils.CI_US) == "true";
                                }
                            }
                        }
                    }
                }                
            }
            #endregion
        }
        #endregion
    }
}
