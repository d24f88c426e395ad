/*
 * Reads global customization overrides from a configuration list. Both loaders query the list for
 * the item whose Title equals #GLOBAL_SETTINGS# and use only the first item returned.
 * LoadOverrides parses that item's Metadata text as XML and turns each Override element directly
 * under the root into a Target/Property/Value record. LoadOverridesString returns the same text
 * without parsing it. A failed or empty query gives an empty result instead of an exception.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Xml.Serialization;
using System.Xml.Linq;

namespace BELRELIO.PowerWebForms
{
    public class CustomizationOverride
    {
        /// <summary>
        /// Each missing attribute has a fallback: "Override" for Target and "" for Property and
        /// Value. For example, Metadata of &lt;Settings&gt;&lt;Override Target="Field"
        /// Property="Label" Value="X"/&gt;&lt;/Settings&gt; gives one override of (Field, Label,
        /// X). Override elements nested below the root's direct children are not read.
        /// </summary>
        internal static CustomizationOverride[] LoadOverrides(string confListUrl, string confListName)
        {
            DataServices ds = new DataServices();
            List<SearchSpec> FSS = new List<SearchSpec>();
            FSS.Add(new SearchSpec() { FieldName = "Title", FieldValue = "#GLOBAL_SETTINGS#", Operator = "Equals", Type = "Text" });

            ListItemCollectionResult res = ds.IntLoad(confListUrl, confListName, FSS.ToArray(), null, "", "", true, 0, false);
            // An error message, a null item array or zero items all count as no settings item. The
            // method then returns an empty array, never null.
            if (!string.IsNullOrEmpty(res.ErrorMessage) || (res.ListItems == null) || (res.ListItems.Length == 0)) {
                return new CustomizationOverride[] { };
            }
            else {
                List<CustomizationOverride> overrides = new List<CustomizationOverride>();
                try {
                    string metadata = res.ListItems[0].GetValue("Metadata") ?? "";
                    if (!string.IsNullOrEmpty(metadata)) {
                        XElement doc = XElement.Parse(metadata);
                        foreach (XElement over in doc.Elements("Override")) {
                            string target = "Override";
                            if (over.Attribute("Target") != null) target = over.Attribute("Target").Value;
                            string property = "";
                            if (over.Attribute("Property") != null) property = over.Attribute("Property").Value;
                            string ovalue = "";
                            if (over.Attribute("Value") != null) ovalue = over.Attribute("Value").Value;

                            overrides.Add(new CustomizationOverride() { Target = target, Property = property, Value = ovalue });
                        }
                    }
                }
                catch (Exception ex) {
                    // The exception is logged and not rethrown. The method still returns the
                    // overrides added before the failure, which is none when the Metadata text is
                    // not well-formed XML.
                    Utils.Error("LoadOverrides.Error " + ex.Message);
                }
                return overrides.ToArray();
            }
        }

        /// <summary>
        /// Runs the same query as LoadOverrides but does no parsing. It returns the Metadata text
        /// unchanged, or "" when there is no settings item or reading the field throws.
        /// </summary>
        internal static string LoadOverridesString(string confListUrl, string confListName)
        {
            DataServices ds = new DataServices();
            List<SearchSpec> FSS = new List<SearchSpec>();
            FSS.Add(new SearchSpec() { FieldName = "Title", FieldValue = "#GLOBAL_SETTINGS#", Operator = "Equals", Type = "Text" });

            ListItemCollectionResult res = ds.IntLoad(confListUrl, confListName, FSS.ToArray(), null, "", "", true, 0, false);
            if (!string.IsNullOrEmpty(res.ErrorMessage) || (res.ListItems == null) || (res.ListItems.Length == 0)) {
                return "";
            }
            else {
                string metadata = "";
                try {
                    metadata = res.ListItems[0].GetValue("Metadata") ?? "";
                }
                catch (Exception ex) {
                    Utils.Error("LoadOverrides.Error " + ex.Message);
                }                
                return metadata;
            }

        }

        /// <summary>
        /// These initial values apply only to instances built elsewhere. LoadOverrides always sets
        /// all three fields and uses "Override", not "Form", when Target is absent.
        /// </summary>
        public string Target = "Form";
        public string Property = "";
        public string Value = "";
    }
}
