/*
 * Loads, saves and builds form customizations for SharePoint lists. Each customization is an item
 * in a configuration list holding form metadata, optional JSON, a target list URL and name,
 * content type names and an optional condition expression. LoadSingle validates the license and
 * picks one customization: by id, by item, by content type or as the list default. Candidates are
 * filtered through CheckCustomizationCondition and ExtractFirstNonEmptyMatch, and the winner
 * becomes a FormTemplate or its raw JSON is handed back. When nothing matches, a template is
 * generated from the list's own fields, and AddNewFields appends controls for fields a template
 * lacks. The List and Overrides fields are assigned inside LoadSingle and read by the template
 * helpers, so GenerateTemplateFromDefaultListSettings needs a prior LoadSingle on the same
 * instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Utilities;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.WebPartPages;
using System.Xml.Linq;
using System.Web;
using System.Web.Services;
using System.Web.Script.Serialization;
using Microsoft.BusinessData;
using Microsoft.BusinessData.Runtime;
using Microsoft.BusinessData.MetadataModel;
using BELRELIO.PowerWebForms.ExpressionEvaluator;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using System.ComponentModel;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Instances carry per-load state in the List and Overrides fields, so one instance is meant to
    /// serve one LoadSingle call and the template work that follows it.
    /// </summary>
    public class CustomizationLoader
    {
        /// <summary>
        /// Target list resolved by LoadSingle through ListInfo.GetListInfoByContentType.
        /// DeserializeTemplate, GenerateTemplateFromDefaultListSettings and GetFields read it, and
        /// it stays null until LoadSingle assigns it.
        /// </summary>
        private List List;
        /// <summary>
        /// Resolves the target list and one customization, then returns a template, raw JSON or an
        /// error. The returned result carries the license trial flag and expiry in every case. The
        /// two selection branches run in opposite order. With an explicit customization id, the
        /// customization is fetched first and the list is then resolved from its content type.
        /// Without an id, the list is resolved first so that its selected content type can drive
        /// the customization search.
        /// </summary>
        public CustomizationResult LoadSingle(string confListUrl, string confListName, string url, string listName, string customizationId, string itemId, 
            string contentTypeIdOrName, string parentListName, bool viewMode, bool getXML)
        {
            ListCustomizationResult customizationResult = null;
            var listInfo = new ListInfo();

            // START CUST SELECTION
            if (!string.IsNullOrEmpty(customizationId))
            {
                // The id path ignores contentTypeIdOrName for selection, because GetCustomization
                // goes straight to GetCustomizationById whenever an id is present.
                customizationResult = GetCustomization(
                    "PowerWebForms", confListUrl, confListName,
                    url, listName, customizationId,
                    itemId,
                    contentTypeIdOrName, parentListName,
                    viewMode,
                    Utils.ApplicationVersion.ToString());
                if (customizationResult.Customization != null)
                {
                    // Uses the content type name stored on the customization rather than the
                    // caller's argument. The resolved list title then replaces listName for the
                    // rest of the method.
                    var listResult = listInfo.GetListInfoByContentType(url, listName, customizationResult.Customization.ContentTypeName, confListUrl, confListName);
                    listName = listResult.List.Title;
                    List = listResult.List;
                }
            }
            else
            {
                // Resolving the list before the search lets the customization lookup use the
                // list's actual title and its selected content type.
                var listResult = listInfo.GetListInfoByContentType(url, listName, contentTypeIdOrName, confListUrl, confListName);
                listName = listResult.List.Title;
                List = listResult.List;
                var contentType = contentTypeIdOrName;
                // When ListInfo picked a content type, its ID replaces whatever id or name the
                // caller passed. GetCustomizationByContentTypeId matches on either form.
                if (this.List.SelectedContentType != null)
                    contentType = List.SelectedContentType.ID;
                customizationResult = GetCustomization(
                    "PowerWebForms", confListUrl, confListName,
                    url, listName, customizationId,
                    itemId,
                    contentType, parentListName,
                    viewMode,
                    Utils.ApplicationVersion.ToString());
            }
            // END CUST SELECTION

            FormTemplate tpl = null;
            // Defaults used when no license info is available: not a trial, and an expiry of
            // DateTime.MaxValue, which means no expiry.
            bool license_isTrial = false;
            DateTime license_Expires = DateTime.MaxValue;
            if (String.IsNullOrEmpty(customizationResult.ErrorMessage))
            {
                if (customizationResult.LicenseInfo != null)
                {
                    license_isTrial = customizationResult.LicenseInfo.IsTrial;
                    license_Expires = customizationResult.LicenseInfo.ExpirationDate;
                }
            }
            // Any error from license validation or from the lookup becomes an Exception in the
            // result instead of being thrown. No template or JSON is returned in that case.
            if (!String.IsNullOrEmpty(customizationResult.ErrorMessage))
            {
                Exception ex = new Exception(customizationResult.ErrorMessage);
                return new CustomizationResult()
                {
                    Error = ex,
                    IsTrial = license_isTrial,
                    Expires = license_Expires
                };
            }

            // Stores the override XML for ApplyOverrides, which reads this field rather than
            // taking a parameter.
            Overrides = customizationResult.Overrides;
            if (customizationResult == null || customizationResult.Customization == null)
            {
                // Fallback when no customization matched: a single-tab, single-section form built
                // from the list's fields. This path uses List.SelectedContentType.Name, so it
                // expects ListInfo to have selected a content type.
                tpl = GenerateTemplateFromDefaultListSettings();
                tpl.MossList = List;
                if (tpl.Translations.Count == 0)
                    tpl.Translations = Utils.GetDefaultTranslations();
                // The generated template is labelled with the selected content type's display
                // name, not its ID.
                tpl.ContentType = List.SelectedContentType.Name;
                ApplyOverrides(tpl);
                AddNewFields(tpl);
                return new CustomizationResult()
                {
                    Template = tpl,
                    IsTrial = license_isTrial,
                    Expires = license_Expires
                };
            }

            var res = new CustomizationResult();

            // The XML metadata path runs when the caller asks for it or when the customization has
            // no JSON. GetCustomizationByItemId and GetCustomizationsOfListAndContentType never
            // read the JSON column, so customizations found through them always take this path.
            if(getXML || String.IsNullOrEmpty(customizationResult.Customization.JSON))
            {
                tpl = DeserializeTemplate(customizationResult.Customization);
                if (tpl.Translations.Count == 0)
                    tpl.Translations = Utils.GetDefaultTranslations();
                tpl.MossList = List;
                ApplyOverrides(tpl);
                AddNewFields(tpl);
                res.Template = tpl;
                res.IsTrial = license_isTrial;
                res.Expires = license_Expires;
            }
            else
            {
                // The JSON path returns the stored JSON untouched together with the list.
                // Overrides and missing-field controls are not applied here.
                res.JSON = customizationResult.Customization.JSON;
                res.MossList = List;
                res.IsTrial = license_isTrial;
                res.Expires = license_Expires;
            }
            return res;
        }
        /// <summary>
        /// XML string of customization overrides loaded alongside the customization. An empty value
        /// makes ApplyOverrides return immediately.
        /// </summary>
        private string Overrides = "";
        /// <summary>
        /// Appends label and input controls for every list field that the template does not yet
        /// cover. Both are checked by name: a label is found through LabelForControl and an input
        /// through TargetFieldName. Controls added here are flagged NotSaved, which keeps them
        /// apart from the stored design. They all get grid position 0,0 and no section, because
        /// they are created with addToTemplate false.
        /// </summary>
        private void AddNewFields(FormTemplate template)
        {
            foreach(Field field in template.MossList.Fields)
            {
                bool label_exists = false;
                bool post_exists = false;
                foreach(FormControl ctrl in template.Controls)
                {
                    if (ctrl.TargetFieldName == field.Name)
                        post_exists = true;
                    if(ctrl.LabelForControl==field.Name)
                        label_exists=true;
                }
                // When either half is missing, both controls are created and bound, but only the
                // missing ones are added. A field that already has a label gets only its input
                // control.
                if (!post_exists || !label_exists)
                {
                    // CreateControlsForListProperty always returns the label at index 0 and the
                    // input at index 1, which the indexing below depends on.
                    var controls = CreateControlsForListProperty(template.MossList.Url, template.MossList.ID, field, template, 0, 0, false);
                    foreach (var c in controls)
                        c.BindToListProperty(template.MossList);
                    if(!label_exists)
                    {
                        controls[0].NotSaved = true;
                        template.Controls.Add(controls[0]);
                    }
                    if(!post_exists)
                    {
                        controls[1].NotSaved = true;
                        template.Controls.Add(controls[1]);
                    }
                }
            }
        }
        /// <summary>
        /// Returns every customization stored for the list and content type, without evaluating
        /// conditions. A lookup error is passed through as ErrorMessage with no customizations.
        /// </summary>
        public AllCustomizationsResult LoadMulti(string confListUrl, string confListName, string url, string listName, string contentTypeIdOrName)
        {
            ListCustomizationCollectionResult customizations = GetCustomizationsOfListAndContentType(confListUrl, confListName, url, listName, contentTypeIdOrName);
            if (!String.IsNullOrEmpty(customizations.ErrorMessage))
            {
                return new AllCustomizationsResult()
                {
                    ErrorMessage = customizations.ErrorMessage
                };
            }
            return new AllCustomizationsResult()
            {
                Customizations = customizations.Customizations.ToArray()
            };
        }
        /// <summary>
        /// Grid layout used by GenerateTemplateFromDefaultListSettings. Only the value 4 puts two
        /// fields side by side; any other value places one field per row.
        /// </summary>
        public int DefaultColumns = 2;
        /// <summary>
        /// Writes one customization item to the configuration list. A non-empty customizationId
        /// updates that item; an empty one inserts a new item. The returned ListItemResult comes
        /// straight from DataServices.
        /// </summary>
        public ListItemResult Save(string confListUrl, string confListName, string url, string listName, string customizationId, string metadata, string condition, string contentTypeName, string json)
        {
            var ds = new DataServices();
            var item = new ListItem();
            if (!String.IsNullOrEmpty(customizationId))
                item.SetValue("ID", customizationId);
            item.SetValue("Metadata", metadata);
            item.SetValue("JSON", json);
            // ListUrl is written only on insert, so an update keeps the URL already stored on the
            // item.
            if (String.IsNullOrEmpty(customizationId))
                item.SetValue("ListUrl", url);
            item.SetValue("ListName", listName);
            // Builds the title as list.contentType[.condition], cutting the condition to 20
            // characters plus an ellipsis. For example, listName "Tasks", content type "Item" and
            // a 25-character condition give "Tasks.Item." plus the first 20 characters and "...".
            // A condition of exactly 20 characters is appended whole.
            var title = string.Format("{0}.{1}", listName, contentTypeName);
            if (!String.IsNullOrEmpty(condition))
            {
                if (condition.Length > 20) {
                    title += "." + condition.Substring(0, 20) + "...";
                } else {
                    title += "." + condition;
                }
            }
            item.SetValue("Title", title);
            item.SetValue("Condition", condition);
            item.SetValue("ContentTypeName", contentTypeName);
            // The full condition is still stored in its own column, so the shortened title is only
            // a label.
            if (!String.IsNullOrEmpty(customizationId))
                return ds.UpdateRecord(confListUrl, confListName, item);
            else
                return ds.InsertRecord(confListUrl, confListName, item, "", "");
        }
        /// <summary>
        /// Builds a template from the customization's XML Metadata. The customization id,
        /// condition, content type and list display name are then copied over any values the
        /// metadata may have set.
        /// </summary>
        private FormTemplate DeserializeTemplate(ListCustomization customization)
        {
            var tpl = new FormTemplate()
            {
                MossList = List
            };
            tpl.Deserialize(customization.Metadata);
            tpl.CustomizationId = customization.Id.ToString();
            tpl.Condition = customization.Condition;
            tpl.ContentType = customization.ContentTypeName;
            tpl.ListTitle = customization.ListDisplayName;
            return tpl;
        }
        /// <summary>
        /// Builds a default form from the list held in List. It makes one tab named "Form" with one
        /// section and a label-plus-input pair per field, placed on a grid. Every control is added
        /// to the template, but only non-hidden ones go into the section.
        /// </summary>
        public FormTemplate GenerateTemplateFromDefaultListSettings()
        {
            var tpl = new FormTemplate();
            tpl.MossList = List;
            int row = 0;
            int col = 0;
            var tab = new FormTab() { Header = "Form" };
            var sec = new FormSection() { ParentTab = tab };
            tab.Sections.Add(sec);
            tpl.Tabs.Add(tab);
            tpl.Sections.Add(sec);

            // Two passes: the first takes fields with Hidden false and the second takes hidden
            // ones. Visible fields therefore get the lower grid rows.
            for (int i = 0; i < 2; i++)
            {
                List<Field> fields;
                if (i == 0)
                    fields = GetFields(true);
                else
                    fields = GetFields(false);
                foreach (var field in fields)
                {
                    // The list title is passed as the listId argument here, so "self" lookups in a
                    // generated form resolve to the title.
                    var controls = CreateControlsForListProperty(List.Url, List.Title, field, tpl, row, col, true);
                    foreach (var c in controls)
                    {
                        // Hidden controls stay in tpl.Controls because addToTemplate is true, but
                        // they get no section or tab.
                        if (!c.IsHidden)
                        {
                            c.ParentSection = sec;
                            c.Section = sec.ID;
                            c.ParentTab = tab;
                            sec.Controls.Add(c);
                        }
                    }
                    // Two-column pairs in four-column mode: the first field takes columns 0 and 1,
                    // the next takes 2 and 3, and then the row advances. Fields 1, 2 and 3 land at
                    // row 0 col 0, row 0 col 2 and row 1 col 0. Otherwise every field gets its own
                    // row at col 0. Rows advance for hidden fields too.
                    if (DefaultColumns == 4)
                    {
                        if (col == 2)
                        {
                            col = 0;
                            row++;
                        }
                        else
                            col = 2;
                    }
                    else
                    {
                        col = 0;
                        row++;
                    }
                }
            }
            // Binding happens after all controls exist, covering the hidden ones that were kept
            // out of the section.
            foreach (var c in tpl.Controls)
                c.BindToListProperty(tpl.MossList);
            return tpl;
        }
        /// <summary>
        /// Creates exactly two controls for one list field: a Label at (row, col) and an input at
        /// (row, col+1). The input's type and settings follow the field type. Lookup and BDC
        /// settings and the list URL and id are copied onto the input. With addToTemplate, both
        /// controls are also appended to the template and linked back to it.
        /// </summary>
        public static List<FormControl> CreateControlsForListProperty(string listUrl, string listId, Field input, FormTemplate parentTemplate, int row, int col, bool addToTemplate)
        {
            var res = new List<FormControl>();
            FormControl c = new FormControl(res);
            res.Add(c);
            // Callers that pass false, such as AddNewFields, decide for themselves which of the
            // two controls to add.
            if (addToTemplate)
            {
                parentTemplate.Controls.Add(c);
                c.ParentTemplate = parentTemplate;
            }
            c.ControlType = "Label";
            c.Name = "lbl_" + input.Name;
            c.LabelForControl = input.Name;
            c.HAlignment = "left";
            c.VAlignment = "center";
            c.GridRow = row;
            c.GridColumn = col;
            c.Value = input.DisplayName;
            // Labels are hidden for hidden, read-only and attachment fields. The type comparison
            // is lowercase in Utils.CI_US, so "Attachments" matches.
            c.IsHidden = input.Hidden || input.ReadOnly || input.Type.ToLower(Utils.CI_US) == "attachments";

            // The input sits one column to the right of its label in the same row.
            col++;
            c = new FormControl(res);
            res.Add(c);
            if (addToTemplate)
            {
                parentTemplate.Controls.Add(c);
                c.ParentTemplate = parentTemplate;
            }
            // Input controls are named "c_" plus the field's internal name, and labels "lbl_" plus
            // the same name.
            c.Name = "c_" + input.Name;
            c.HAlignment = "stretch";
            c.VAlignment = "center";
            c.GridRow = row;
            c.GridColumn = col;
            c.TargetFieldName = input.Name;
            c.BDCRelatedField = "";
            // Each BDC property defaults to an empty string and is replaced only when the field
            // has a BDCField, so these properties are never null here.
            if (input.BDCField != null)
                c.BDCRelatedField = input.BDCField.RelatedField;
            c.BDCEntityName = "";
            if (input.BDCField != null)
                c.BDCEntityName = input.BDCField.EntityName;
            c.BDCFieldName = "";
            if (input.BDCField != null)
                c.BDCFieldName = input.BDCField.BDCFieldName;
            c.BDCInstance = "";
            if (input.BDCField != null)
                c.BDCInstance = input.BDCField.SystemInstance;
            c.BDCEntityNamespace = "";
            if (input.BDCField != null)
                c.BDCEntityNamespace = input.BDCField.EntityNamespace;
            c.TermSetId = input.TermSetId;
            c.AnchorId = input.AnchorId;
            c.IsPathRendered = input.IsPathRendered;
            c.TaxonomyHiddenFieldId = input.TaxonomyHiddenFieldId;
            c.IsTaxonomyKeyword = input.IsTaxonomyKeyword;
            c.TermsForTagging = false;
            c.IsEnabled = !input.ReadOnly;
            c.IsEnabledOnEdit = c.IsEnabled;
            c.DefaultValue = input.DefaultValue;
            c.ListProperty = input;

            // "PeopleAndGroups" allows groups as well as people; any other non-empty mode
            // restricts the picker to people. An empty mode leaves the control's default
            // unchanged.
            if (!String.IsNullOrEmpty(input.UserSelectionMode))
            {
                if (input.UserSelectionMode == "PeopleAndGroups")
                    c.People_AllowPeopleSelectionOnly = false;
                else
                    c.People_AllowPeopleSelectionOnly = true;
            }
            c.People_SpecificGroupToSelectFrom = "";
            // A scope of "0" is treated like an empty scope, so no group restriction is set.
            if (!String.IsNullOrEmpty(input.UserSelectionScope) && input.UserSelectionScope != "0")
                c.People_SpecificGroupToSelectFrom = input.UserSelectionScope;

            // The input follows the same hiding rule as its label, and the content type field is
            // always hidden on top of that.
            c.IsHidden = input.Hidden || input.ReadOnly || input.Type.ToLower(Utils.CI_US) == "attachments";
            // The name compared here is "c_" plus the internal name, so this test never matches.
            // The content type input is not hidden by this check.
            if (c.Name.ToLower(Utils.CI_US) == "contenttype")
                c.IsHidden = true;
            c.IsRequired = input.Required;
            c.Lookup_AllowUserDefinedChoice = input.FillInChoices;
            // Read-only fields always get a plain TextBox, whatever their type, and are disabled
            // through IsEnabled above.
            if (input.ReadOnly)
                c.ControlType = "TextBox";
            else
            {
                switch (input.Type.ToLower(Utils.CI_US))
                {
                    case "text":
                        c.ControlType = "TextBox";
                        break;
                    case "counter":
                        c.ControlType = "TextBox";
                        c.IsEnabled = false;
                        c.IsEnabledOnEdit = false;
                        break;
                    case "note":
                        c.ControlType = "TextBox";
                        if (input.RichText)
                            c.ControlType = "RichTextBox";
                        break;
                    case "lookup":
                        // Lookups with no target list, or pointing at "DOCS" (any case), get a
                        // plain TextBox instead of a picker.
                        if (!String.IsNullOrEmpty(input.LookupListId) && input.LookupListId.ToUpper(Utils.CI_US) != "DOCS")
                        {
                            c.Lookup_ListId = input.LookupListId.ToUpper(Utils.CI_US);
                            // The id was upper-cased one line earlier, so "self" in any case
                            // matches here and is replaced by the listId argument.
                            if (!String.IsNullOrEmpty(c.Lookup_ListId) && c.Lookup_ListId.ToLower(Utils.CI_US) == "self")
                                c.Lookup_ListId = listId;
                            c.ControlType = "ComboBox";
                            c.Lookup_ValueFieldName = "ID";
                            c.Lookup_DisplayFieldName = input.LookupShowField;
                            c.Lookup_Url = listUrl;
                            // A single lookup that allows multiple values is shown as a multi
                            // picker, the same as a "lookupmulti" field.
                            if (input.AllowMultiple)
                                c.ControlType = "MultiLookupPicker";
                        }
                        else
                        {
                            c.ControlType = "TextBox";
                        }
                        break;
                    case "lookupmulti":
                        if (!String.IsNullOrEmpty(input.LookupListId) && input.LookupListId.ToUpper(Utils.CI_US) != "DOCS")
                        {
                            c.Lookup_ListId = input.LookupListId.ToUpper(Utils.CI_US);
                            if (!String.IsNullOrEmpty(c.Lookup_ListId) && c.Lookup_ListId.ToLower(Utils.CI_US) == "self")
                                c.Lookup_ListId = listId;
                            c.ControlType = "MultiLookupPicker";
                            c.Lookup_ValueFieldName = "ID";
                            c.Lookup_DisplayFieldName = input.LookupShowField;
                            c.Lookup_Url = listUrl;
                        }
                        else
                        {
                            c.ControlType = "TextBox";
                        }
                        break;
                    case "tagtextfield":
                        c.ControlType = "TextBox";
                        break;
                    case "boolean":
                        c.ControlType = "CheckBox";
                        break;
                    case "choice":
                        // Choice fields that accept fill-in values get a combo that takes free
                        // text; others get a plain ComboBox.
                        if (c.Lookup_AllowUserDefinedChoice)
                            c.ControlType = "FillInChoiceCombo";
                        else
                            c.ControlType = "ComboBox";
                        break;
                    case "multichoice":
                        c.ControlType = "MultiLookupPicker";
                        break;
                    case "datetime":
                        c.ControlType = "DatePicker";
                        break;
                    case "user":
                        c.ControlType = "PeoplePicker";
                        // User fields that allow multiple values become MultiPeoplePicker, the
                        // same as "usermulti".
                        if (input.AllowMultiple)
                            c.ControlType = "MultiPeoplePicker";
                        break;
                    case "usermulti":
                        c.ControlType = "MultiPeoplePicker";
                        break;
                    case "integer":
                        c.ControlType = "NumberTextBox";
                        break;
                    case "attachments":
                        c.ControlType = "TextBox";
                        break;
                    case "computed":
                        c.ControlType = "TextBox";
                        break;
                    case "number":
                        c.ControlType = "NumberTextBox";
                        break;
                    case "currency":
                        c.ControlType = "NumberTextBox";
                        break;
                    case "guid":
                        c.ControlType = "TextBox";
                        break;

                    case "url":
                        c.ControlType = "HyperlinkTextBox";
                        c.HyperlinkFormat = input.Format;
                        break;
                    case "taxonomyfieldtype":
                        c.ControlType = "LookupPicker";
                        c.Lookup_ValueFieldName = "ID";
                        c.Lookup_DisplayFieldName = "Name";
                        break;
                    case "taxonomyfieldtypemulti":
                        c.ControlType = "MultiLookupPicker";
                        c.Lookup_ValueFieldName = "ID";
                        c.Lookup_DisplayFieldName = "Name";
                        break;
                    case "businessdata":
                        c.ControlType = "LookupPicker";
                        c.Lookup_ValueFieldName = "BdcIdentity";
                        // BDC lookups use BdcIdentity as the value. The display field is set only
                        // when BDC metadata exists and is otherwise left unset.
                        if(input.BDCField!=null)
                            c.Lookup_DisplayFieldName = input.BDCField.BDCFieldName;
                        break;
                    default:
                        c.ControlType = "TextBox";
                        break;
                }
            }

            return res;
        }
        /// <summary>
        /// Returns the fields of List whose Hidden flag matches the request, in list order.
        /// </summary>
        private List<Field> GetFields(bool visible)
        {
            var res = new List<Field>();
            foreach (var f in List.Fields)
            {
                // visible true selects fields with Hidden false, and visible false selects fields
                // with Hidden true.
                if (f.Hidden == !visible)
                    res.Add(f);
            }
            return res;
        }
        /// <summary>
        /// Reads the Overrides XML. Each CO child element of the root is read for its Target,
        /// Property and Value attributes, and a missing attribute gives an empty string.
        /// </summary>
        private void ApplyOverrides(FormTemplate template)
        {
            if (String.IsNullOrEmpty(Overrides))
                return;

            try
            {
                // Malformed XML makes XElement.Parse throw. The empty catch below absorbs it, so a
                // bad override string leaves the template unchanged without any error.
                var xml = XElement.Parse(Overrides);
                var cos = xml.Elements("CO");
                foreach (var co in cos)
                {
                    var target = "";
                    var targetAtt = co.Attribute("Target");
                    if (targetAtt != null)
                        target = targetAtt.Value;
                    var prop = "";
                    var propAtt = co.Attribute("Property");
                    if (propAtt != null)
                        prop = propAtt.Value;
                    var val = "";
                    var valAtt = co.Attribute("Value");
                    if (valAtt != null)
                        val = valAtt.Value;
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Validates the license, then sends the lookup to one of four finders depending on which
        /// arguments are present. The license info is attached to whatever result comes back. Each
        /// stage's elapsed time is written through Utils.Debug.
        /// </summary>
        private ListCustomizationResult GetCustomization(
            string AppName,
            string ConfListUrl, 
            string ConfListIdOrName, 
            string ListUrl, string ListIdOrName,
            string CustomizationId, 
            string ItemId,
            string ContentTypeIdOrName,
            string parentListName,
            bool viewMode,
            string v)
        {
            var timeStart = DateTime.Now;
            // The license is checked against the list id or name. A validation error stops the
            // method before any customization lookup.
            var license = Utils.ValidateLicense(AppName, v, null, ListIdOrName);
            var tm1 = DateTime.Now - timeStart;
            Utils.Debug("TIME_SPAN for Licensing " + tm1.ToString());
            timeStart = DateTime.Now;
            if (!String.IsNullOrEmpty(license.ValidationError))
            {
                var r = new ListCustomizationResult();
                r.ErrorMessage = "License validation failed for Application = '" + AppName + "', List = '" + ListIdOrName + "'\n"
                    + license.ValidationError;
                r.LicenseInfo = license;
                return r;
            }

            ListCustomizationResult result = null;
            // An explicit id wins over every other argument. It must be numeric, because it goes
            // through Convert.ToInt32.
            if (!String.IsNullOrEmpty(CustomizationId))
            {
                result = GetCustomizationById(ConfListUrl, ConfListIdOrName, Convert.ToInt32(CustomizationId));
                tm1 = DateTime.Now - timeStart;
                Utils.Debug("TIME_SPAN for GetCustomizationById " + tm1.ToString());
            }
            else
            {
                // Selection order: item plus content type, then item alone, then content type
                // alone, then the list default. For example, an item id with no content type goes
                // to GetCustomizationByItemId.
                if (!String.IsNullOrEmpty(ItemId))
                {
                    if (!String.IsNullOrEmpty(ContentTypeIdOrName))
                    {
                        result = GetCustomizationByContentTypeId(ConfListUrl, ConfListIdOrName, ListUrl, ListIdOrName, ItemId,
                            ContentTypeIdOrName, parentListName, viewMode);
                        tm1 = DateTime.Now - timeStart;
                        Utils.Debug("TIME_SPAN for GetCustomizationByContentTypeId " + tm1.ToString());
                    }
                    else
                    {
                        result = GetCustomizationByItemId(ConfListUrl, ConfListIdOrName, ListUrl, ListIdOrName, ItemId,
                            parentListName, viewMode);
                        tm1 = DateTime.Now - timeStart;
                        Utils.Debug("TIME_SPAN for GetCustomizationByItemId " + tm1.ToString());
                    }
                }
                else
                {
                    if (!String.IsNullOrEmpty(ContentTypeIdOrName))
                    {
                        result = GetCustomizationByContentTypeId(ConfListUrl, ConfListIdOrName, ListUrl, ListIdOrName, "",
                            ContentTypeIdOrName, parentListName, viewMode);
                        tm1 = DateTime.Now - timeStart;
                        Utils.Debug("TIME_SPAN for GetCustomizationByContentTypeId " + tm1.ToString());
                    }
                    else
                    {
                        result = GetDefaultCustomization(ConfListUrl, ConfListIdOrName, ListUrl, ListIdOrName,
                            parentListName, viewMode);
                        tm1 = DateTime.Now - timeStart;
                        Utils.Debug("TIME_SPAN for GetDefaultCustomization " + tm1.ToString());
                    }
                }
            }

            // GetCustomizationByItemId returns null when the item is missing. That case becomes an
            // empty result here, with no customization and no error, so LoadSingle falls back to a
            // generated template.
            if (result == null)
                result = new ListCustomizationResult();

            result.LicenseInfo = license;
            return result;
        }

        #region "Miscelaneous Functions"

        /// <summary>
        /// Lists every customization for a list, optionally narrowed to one content type.
        /// Conditions are not evaluated and the JSON column is not read. Any exception yields an
        /// empty array with ErrorMessage set.
        /// </summary>
        public ListCustomizationCollectionResult GetCustomizationsOfListAndContentType(string ConfListUrl, string ConfListIdOrName, 
            string ListUrl, string ListIdOrName, string ContentTypeIdOrName)
        {
            try
            {
                var result = new List<ListCustomization>();
                using (var site = new SPSite(ListUrl))
                using (var web = site.OpenWeb())
                using (var confSite = new SPSite(ConfListUrl))
                using (var confWeb = confSite.OpenWeb())
                {
                    string ctName = "";
                    // The argument may be a content type ID or a name. Either way it is converted
                    // to the name, because the configuration list stores names.
                    foreach (SPContentType sp_ContentType in Utils.GetList(web, ListIdOrName).ContentTypes)
                    {
                        var id = sp_ContentType.Id;
                        if (id.ToString() == ContentTypeIdOrName || sp_ContentType.Name == ContentTypeIdOrName)
                            ctName = sp_ContentType.Name;
                    }
                    // The ListUrl group accepts an exact URL or the URL followed by ";" anywhere
                    // in a semicolon-separated value, so one customization can serve several
                    // lists.
                    var specs = new List<SearchSpec>();
                    specs.Add(new SearchSpec() { FieldName = "ListName", FieldValue = ListIdOrName, Operator = "Equals", Type = "Text" });
                    specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                    specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });
                    // The content-type group matches an exact name, a name at the start of "A;B;"
                    // or ";name;" inside it. For example, stored "Item;Task;" matches "Item"
                    // through BeginsWith and "Task" through Contains. If no content type matched,
                    // the group is left out and customizations for every content type come back.
                    if (!String.IsNullOrEmpty(ctName))
                    {
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName + ";", Operator = "BeginsWith", Type = "Text", Clause = "OR" });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ";" + ctName + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });
                    }
                    var query = new SPQuery();
                    query.Query = Utils.GenerateQuery(specs.ToArray(), "", true);
                    var items = Utils.GetList(confWeb, ConfListIdOrName).GetItems(query);
                    foreach (SPListItem item in items)
                    {
                        var customization = new ListCustomization();
                        customization.Id = Convert.ToInt32(Utils.GetItemValue(item, "ID"));
                        customization.ListUrl = Utils.GetItemValue(item, "ListUrl");
                        customization.ListDisplayName = Utils.GetItemValue(item, "ListName");
                        customization.ContentTypeName = Utils.GetItemValue(item, "ContentTypeName");
                        customization.Condition = Utils.GetItemValue(item, "Condition");
                        customization.Metadata = Utils.GetItemValue(item, "Metadata");
                        result.Add(customization);
                    }
                }
                return new ListCustomizationCollectionResult()
                {
                    Customizations = result.ToArray()
                };
            }
            catch (Exception ex)
            {
                // The inner exception's message is preferred because it usually carries the
                // SharePoint cause. The same pattern is used in every lookup method below.
                string msg = ex.Message;
                if (ex.InnerException != null)
                    msg = ex.InnerException.Message;
                Utils.Error("Customizations.GetCustomizationsOfListAndContentType : " + msg);
                var r = new ListCustomizationCollectionResult();
                r.Customizations = new ListCustomization[0];
                r.ErrorMessage = msg;
                return r;
            }
        }
        /// <summary>
        /// Reads one configuration item by its numeric id, including JSON and Metadata. The
        /// condition is not evaluated. Failures, including a missing item, come back as
        /// ErrorMessage.
        /// </summary>
        public ListCustomizationResult GetCustomizationById(string ConfListUrl, string ConfListIdOrName, 
            int CustomizationId)
        {
            try
            {
                using (var confSite = new SPSite(ConfListUrl))
                using (var confWeb = confSite.OpenWeb())
                {
                    var item = Utils.GetList(confWeb, ConfListIdOrName).GetItemById(CustomizationId);
                    var customization = new ListCustomization();
                    customization.Id = Convert.ToInt32(Utils.GetItemValue(item, "ID"));
                    customization.ListUrl = Utils.GetItemValue(item, "ListUrl");
                    customization.ListDisplayName = Utils.GetItemValue(item, "ListName");
                    customization.ContentTypeName = Utils.GetItemValue(item, "ContentTypeName");
                    customization.Condition = Utils.GetItemValue(item, "Condition");
                    customization.JSON = Utils.GetItemValue(item, "JSON");
                    customization.Metadata = Utils.GetItemValue(item, "Metadata");
                    // Overrides are loaded from the configuration list as a whole, not from the
                    // customization item.
                    return new ListCustomizationResult()
                    {
                        Customization = customization,
                        Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                    };
                }
            }
            catch (Exception ex)
            {
                string msg = ex.Message;
                if (ex.InnerException != null)
                    msg = ex.InnerException.Message;
                Utils.Error("Customizations.GetCustomizationById : " + msg);
                return new ListCustomizationResult()
                {
                    Customization = null,
                    ErrorMessage = msg
                };
            }
        }
        /// <summary>
        /// Finds the customization for a list when neither an item nor a content type is given. It
        /// guesses the content type, gets matching configuration items and keeps those whose
        /// condition holds with no item data. Overrides are returned even when nothing matches.
        /// </summary>
        public ListCustomizationResult GetDefaultCustomization(string ConfListUrl, string ConfListIdOrName, 
            string ListUrl, string ListIdOrName,
            string parentListName, bool viewMode)
        {
            try
            {
                using (var site = new SPSite(ListUrl))
                using (var web = site.OpenWeb())
                {
                    string ctName = "";
                    var list = Utils.GetList(web, ListIdOrName);
                    using (var confSite = new SPSite(ConfListUrl))
                    using (var confWeb = confSite.OpenWeb())
                    {
                        var confList = Utils.GetList(confWeb, ConfListIdOrName);
                        // A single content type is used as-is. Otherwise the first non-folder
                        // content type in list order is used, and "Item" is the fallback when none
                        // qualifies.
                        if (list.ContentTypes.Count == 1)
                            ctName = list.ContentTypes[0].Name;
                        else
                        {
                            foreach (SPContentType ct in list.ContentTypes)
                            {
                                if (!Utils.IsFolderContentType(ct) && ctName == "")
                                    ctName = ct.Name;
                            }
                        }
                        if (string.IsNullOrEmpty(ctName))
                            ctName = "Item";

                        var specs = new List<SearchSpec>();
                        specs.Add(new SearchSpec() { FieldName = "ListName", FieldValue = ListIdOrName, Operator = "Equals", Type = "Text" });
                        specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName + ";", Operator = "BeginsWith", Type = "Text", Clause = "OR" });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ";" + ctName + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });

                        var query = new SPQuery();
                        query.Query = Utils.GenerateQuery(specs.ToArray(), "", true);
                        var items = confList.GetItems(query);
                        var result = new List<ListCustomization>();
                        foreach (SPListItem item in items)
                        {
                            var customization = new ListCustomization();
                            customization.Id = Convert.ToInt32(Utils.GetItemValue(item, "ID"));
                            customization.ListUrl = Utils.GetItemValue(item, "ListUrl");
                            customization.ListDisplayName = Utils.GetItemValue(item, "ListName");
                            customization.ContentTypeName = Utils.GetItemValue(item, "ContentTypeName");
                            customization.Condition = Utils.GetItemValue(item, "Condition");
                            customization.JSON = Utils.GetItemValue(item, "JSON");
                            customization.Metadata = Utils.GetItemValue(item, "Metadata");
                            // A null data item makes the condition check replace every field
                            // placeholder with an empty string.
                            if (CheckCustomizationCondition(customization, null, list, parentListName, viewMode))
                                result.Add(customization);
                        }
                        // Among passing candidates, ExtractFirstNonEmptyMatch prefers the last one
                        // that has a condition.
                        if (result.Count > 0)
                        {
                            return new ListCustomizationResult()
                            {
                                Customization = ExtractFirstNonEmptyMatch(result),
                                Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                            };
                        }
                    }
                }
                return new ListCustomizationResult()
                {
                    Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                };
            }
            catch (Exception ex)
            {
                string msg = ex.Message;
                if (ex.InnerException != null)
                    msg = ex.InnerException.Message;
                Utils.Error("Customizations.GetDefaultCustomization : " + msg);
                return new ListCustomizationResult()
                {
                    Customization = null,
                    ErrorMessage = msg
                };
            }
        }
        /// <summary>
        /// Finds the customization for a list and a content type given by ID or name, optionally in
        /// the context of one item. The item's values feed condition evaluation when id is
        /// non-empty. Unlike the other finders, it filters ListName by the resolved list's title.
        /// </summary>
        public ListCustomizationResult GetCustomizationByContentTypeId(string ConfListUrl, string ConfListIdOrName,
            string ListUrl, string ListIdOrName, string id, string ContentTypeIdOrName, string parentListName, bool viewMode)
        {
            try
            {
                Utils.Debug(string.Format("GetCustomizationByContentTypeId: ListUrl={0}, List={1}, id={2}, ContentType={3}, ParentList={4}, ViewMode={5}",
                    ListUrl, ListIdOrName, id, ContentTypeIdOrName, parentListName, viewMode.ToString()));

                using (var site = new SPSite(ListUrl))
                using (var web = site.OpenWeb())
                using (var confSite = new SPSite(ConfListUrl))
                using (var confWeb = confSite.OpenWeb())
                {
                    string ctName = "";
                    var list = Utils.GetList(web, ListIdOrName);
                    SPListItem item = null;
                    // External-data lists are read with the string id as-is; normal lists need a
                    // numeric id.
                    if (!String.IsNullOrEmpty(id))
                    {
                        if (Utils.HasExternalDataSource(list))
                            item = Utils.GetExternalListItem(list, id);
                        else
                            item = Utils.GetListItem(list, Convert.ToInt32(id));
                    }
                    // The search name comes from ContentType.GetUSName, not ct.Name, and is
                    // matched against the argument by ID string or by that name. If nothing
                    // matches, ctName stays empty and the query searches for an empty content type
                    // name.
                    foreach (SPContentType ct in list.ContentTypes)
                    {
                        var c = ContentType.GetUSName(ct);
                        Utils.Debug("Checking ContentType " + ct.Name + " [" + c + "], " + ct.Id.ToString()
                            );
                        if (ct.Id.ToString() == ContentTypeIdOrName || c == ContentTypeIdOrName)
                            ctName = c;
                    }
                    Utils.Debug("ContentType=" + ctName);

                    var specs = new List<SearchSpec>();
                    specs.Add(new SearchSpec() { FieldName = "ListName", FieldValue = list.Title, Operator = "Equals", Type = "Text" });
                    specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                    specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName + ";", Operator = "BeginsWith", Type = "Text", Clause = "OR" });
                    specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ";" + ctName + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });
                    specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                    specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });

                    var query = new SPQuery();
                    query.Query = Utils.GenerateQuery(specs.ToArray(), "", true);
                    var result_items = Utils.GetList(confWeb, ConfListIdOrName).GetItems(query);
                    var result = new List<ListCustomization>();
                    foreach (SPListItem citem in result_items)
                    {
                        var customization = new ListCustomization();
                        customization.Id = Convert.ToInt32(Utils.GetItemValue(citem, "ID"));
                        customization.ListUrl = Utils.GetItemValue(citem, "ListUrl");
                        customization.ListDisplayName = Utils.GetItemValue(citem, "ListName");
                        customization.ContentTypeName = Utils.GetItemValue(citem, "ContentTypeName");
                        customization.Condition = Utils.GetItemValue(citem, "Condition");
                        customization.JSON = Utils.GetItemValue(citem, "JSON");
                        customization.Metadata = Utils.GetItemValue(citem, "Metadata");
                        // item is null when no id was given, and then conditions are evaluated
                        // with blank placeholders.
                        if (CheckCustomizationCondition(customization, item, list, parentListName, viewMode))
                            result.Add(customization);
                    }
                    if (result.Count > 0)
                    {
                        return new ListCustomizationResult()
                        {
                            Customization = ExtractFirstNonEmptyMatch(result),
                            Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                        };
                    }
                }
                return new ListCustomizationResult()
                {
                    Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                };
            }
            catch (Exception ex)
            {
                string msg = ex.Message;
                if (ex.InnerException != null)
                    msg = ex.InnerException.Message;
                Utils.Error("Customizations.GetCustomizationByContentTypeId : " + msg);
                return new ListCustomizationResult()
                {
                    Customization = null,
                    ErrorMessage = msg
                };
            }
        }
        /// <summary>
        /// Finds the customization for one existing item, using the item's own content type. It
        /// returns null when the item cannot be loaded, and GetCustomization turns that into an
        /// empty result.
        /// </summary>
        public ListCustomizationResult GetCustomizationByItemId(string ConfListUrl, string ConfListIdOrName, 
            string ListUrl, string ListIdOrName, string ItemId,
            string parentListName, bool viewMode)
        {
            try
            {
                using (var site = new SPSite(ListUrl))
                using (var web = site.OpenWeb())
                {
                    var list = Utils.GetList(web, ListIdOrName);
                    SPListItem item = null;
                    // External-data lists take the string id; normal lists need a numeric id.
                    if (Utils.HasExternalDataSource(list))
                        item = Utils.GetExternalListItem(list, ItemId);
                    else
                        item = Utils.GetListItem(list, Convert.ToInt32(ItemId));
                    if (item == null)
                        return null;
                    using (var confSite = new SPSite(ConfListUrl))
                    using (var confWeb = confSite.OpenWeb())
                    {
                        // "Item" is used when the item has no content type.
                        string ctName = "Item";
                        if (item.ContentType != null)
                            ctName = item.ContentType.Name;
                        Utils.Debug("Cuctomizations.GetCustomizationByItemId: ContentType = " + ctName);

                        var specs = new List<SearchSpec>();
                        specs.Add(new SearchSpec() { FieldName = "ListName", FieldValue = ListIdOrName, Operator = "Equals", Type = "Text" });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ctName + ";", Operator = "BeginsWith", Type = "Text", Clause = "OR" });
                        specs.Add(new SearchSpec() { FieldName = "ContentTypeName", FieldValue = ";" + ctName + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl, Operator = "Equals", Type = "Text", Clause = "OR", LeftParenthesis = true });
                        specs.Add(new SearchSpec() { FieldName = "ListUrl", FieldValue = ListUrl + ";", Operator = "Contains", Type = "Text", RightParenthesis = true });

                        var query = new SPQuery();
                        query.Query = Utils.GenerateQuery(specs.ToArray(), "", true);
                        var result_items = Utils.GetList(confWeb, ConfListIdOrName).GetItems(query);
                        var result = new List<ListCustomization>();
                        foreach (SPListItem citem in result_items)
                        {
                            var customization = new ListCustomization();
                            customization.Id = Convert.ToInt32(Utils.GetItemValue(citem, "ID"));
                            customization.ListUrl = Utils.GetItemValue(citem, "ListUrl");
                            customization.ListDisplayName = Utils.GetItemValue(citem, "ListName");
                            customization.ContentTypeName = Utils.GetItemValue(citem, "ContentTypeName");
                            customization.Condition = Utils.GetItemValue(citem, "Condition");
                            customization.Metadata = Utils.GetItemValue(citem, "Metadata");
                            if (CheckCustomizationCondition(customization, item, list, parentListName, viewMode))
                                result.Add(customization);
                        }
                        if (result.Count > 0)
                        {
                            return new ListCustomizationResult()
                            {
                                Customization = ExtractFirstNonEmptyMatch(result),
                                Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                            };
                        }
                    }
                }
                return new ListCustomizationResult()
                {
                    Overrides = CustomizationOverride.LoadOverridesString(ConfListUrl, ConfListIdOrName)
                };
            }
            catch (Exception ex)
            {
                string msg = ex.Message;
                if (ex.InnerException != null)
                    msg = ex.InnerException.Message;
                Utils.Error("Customizations.GetCustomizationByItemId : " + msg);
                return new ListCustomizationResult()
                {
                    Customization = null,
                    ErrorMessage = msg
                };
            }
        }
        /// <summary>
        /// Returns the ID string and display name of every content type on the list. On failure,
        /// ContentTypes is null and ErrorMessage holds the cause.
        /// </summary>
        public ContentTypeCollectionResult GetContentTypesOfList(string ListUrl, string ListIdOrName)
        {
            try
            {
                var list_content_types = new List<ContentType>();
                using (var site = new SPSite(ListUrl))
                using (var web = site.OpenWeb())
                {
                    var list = Utils.GetList(web, ListIdOrName);
                    foreach (SPContentType ct in list.ContentTypes)
                    {
                        list_content_types.Add(new ContentType()
                        {
                            ID = ct.Id.ToString(),
                            Name = ct.Name
                        });
                    }
                }
                return new ContentTypeCollectionResult()
                {
                    ContentTypes = list_content_types.ToArray()
                };
            }
            catch (Exception ex)
            {
                string msg = ex.Message;
                if (ex.InnerException != null)
                    msg = ex.InnerException.Message;
                Utils.Error("Customizations.GetContentTypesOfList : " + msg);
                return new ContentTypeCollectionResult()
                {
                    ContentTypes = null,
                    ErrorMessage = msg
                };
            }
        }
        /// <summary>
        /// Decides whether a customization applies. Field placeholders in its condition are
        /// replaced, and the result is evaluated with an ExpEvaluator extended by EvalHelper, which
        /// carries the parent list name and view mode. A blank condition always applies. Any
        /// evaluation error, or a result that is not a bool, gives false.
        /// </summary>
        private bool CheckCustomizationCondition(ListCustomization Customization, SPListItem DataItem, SPList list, 
            string parentListName, bool viewMode)
        {
            if (String.IsNullOrEmpty(Customization.Condition))
                return true;
            string sval = Customization.Condition;
            string sexp = sval;
            var eval = new ExpressionEvaluator.ExpEvaluator();
            eval.AddExtraFunctions(new EvalHelper()
            {
                ParentListName = parentListName,
                InViewMode = viewMode
            });
            try
            {
                // With an item, three placeholder forms are replaced per field by internal name.
                // "{value:X}" takes the lookup id part, "{name:X}" the lookup name part and "{X}"
                // the raw value, and a null value becomes "". For example, with a Status field
                // holding Open, "{Status}" in the condition becomes Open.
                if (DataItem != null)
                {
                    foreach (SPField f in DataItem.Fields)
                    {
                        try
                        {
                            // A failure on one field is logged and skipped, so the other fields
                            // are still substituted.
                            sexp = sexp.Replace("{value:" + f.InternalName + "}", Utils.GetIdFromLookupValue(Utils.GetItemValue(DataItem, f) ?? ""));
                            sexp = sexp.Replace("{name:" + f.InternalName + "}", Utils.GetNameFromLookupValue(Utils.GetItemValue(DataItem, f) ?? ""));
                            sexp = sexp.Replace("{" + f.InternalName + "}", Utils.GetItemValue(DataItem, f) ?? "");
                        } catch(Exception ex)
                        {
                            Utils.Error(String.Format("Customizations.CheckCustomizationCondition : Condition {0}, Field {1}, Exception {2}", 
                                sexp, f.InternalName, ex.Message));
                        }
                    }
                }
                else
                {
                    // Without an item, every placeholder of the list's fields is replaced by an
                    // empty string, so conditions are judged as for a blank item.
                    foreach(SPField f in list.Fields)
                    {
                        try
                        {
                            sexp = sexp.Replace("{value:" + f.InternalName + "}", "");
                            sexp = sexp.Replace("{name:" + f.InternalName + "}", "");
                            sexp = sexp.Replace("{" + f.InternalName + "}", "");
                        } catch(Exception ex)
                        {
                            Utils.Error(String.Format("Customizations.CheckCustomizationCondition : Condition {0}, Field {1}, Exception {2}",
                                sexp, f.InternalName, ex.Message));
                        }
                    }
                }
                // The direct cast throws when the evaluator returns a non-bool. The outer catch
                // turns that into false.
                var result = (bool)eval.Eval(sexp);
                Utils.Error(string.Format(
                    "Customizations.CheckCustomizationCondition : Condition {0}, Replaced {1}, Result {2}", 
                    sexp, sval, result.ToString()
                ));
                return result;
            } catch(Exception ex)
            {
                Utils.Error(string.Format(
                    "Customizations.CheckCustomizationCondition : Condition {0}, Exception {1}",
                    sexp, ex.Message
                ));
                // A condition that cannot be evaluated excludes the customization rather than
                // stopping the search.
                return false;
            }
        }
        /// <summary>
        /// Picks one customization from the passing candidates by scanning from last to first. It
        /// returns the last one with a non-empty condition, or the first element if none has one.
        /// For example, [A no condition, B condition, C no condition] gives B, and [A condition, B
        /// no condition] gives A.
        /// </summary>
        private ListCustomization ExtractFirstNonEmptyMatch(List<ListCustomization> customization_matches)
        {
            // Index 0 is returned whether or not it has a condition, so a non-empty list always
            // yields a customization.
            for (int i = customization_matches.Count - 1; i >= 0; i--)
            {
                if (i == 0)
                    return customization_matches[i];
                else
                {
                    if (!String.IsNullOrEmpty(customization_matches[i].Condition))
                        return customization_matches[i];
                }
            }
            // Reached only for an empty list. The callers check Count > 0 before calling.
            return null;
        }

        #endregion
    }
}
