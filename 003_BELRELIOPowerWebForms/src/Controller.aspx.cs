/*
 * On first load it reads query-string values into the page's public string properties and, in
 * inline customization mode, serializes a stored form design into CUSTOMIZATION. On a postback
 * that passes the SharePoint form digest check, it opens the site and list named by the posted
 * SYS_ fields and finds the item by SYS_ID. It removes the attachments listed in
 * SYS_ATTACHMENTS_TO_DELETE, adds each uploaded file as an attachment, and saves the item once.
 * Any failure is caught and turned into ErrorMessage, using sError and sFile to say which stage
 * and which file failed.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.IO;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;

namespace BELRELIO.PowerWebForms
{
    public partial class Form : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.HtmlControls.HtmlGenericControl div_PF_Main;

        public string ErrorMessage { get; set; }

        public string RootFolder { get; set; }

        public string VersionNo { get; set; }
        public string IsNewFolder { get; set; }
        public string ContentTypeId { get; set; }

        public string RTL { get; set; }
        public string CUSTOMIZATION { get; set; }
        public string PF_MAIN_LOOKUPS { get; set; }

        protected void Page_Load(object sender, EventArgs e)
        {
            // sFile and sError are updated as work proceeds so the catch block can report the last
            // file touched and the stage reached. sError starts as "Deleting", so a failure before
            // uploading begins, such as a bad list name or ID, is reported as "Deleting".
            string sFile = "";
            string sError = "Deleting";

            if (!Page.IsPostBack)
            {
                DataServices srv = new DataServices();
                List<SearchSpec> specsx = new List<SearchSpec>();
                
                specsx.Add(new SearchSpec{ FieldName= "Customer=Customers.ID:ID", FieldValue="0", Operator= "Greater", Type= "Counter"} );

                var columnsx = new List<string>();
                columnsx.Add("ID");
                columnsx.Add("Title");
                columnsx.Add("Customer");
                columnsx.Add("Customers.AFM");
                columnsx.Add("Customers.ID");
                columnsx.Add("Customers.Address");

                srv.Load("http://sharepoint-dev.example", "Cases", specsx.ToArray(), columnsx.ToArray(), "", "", true, 0);

                int VN = 0;
                // A missing or non-numeric value leaves VN at 0: "3" gives "3", while "abc" gives
                // "0" because the conversion exception is swallowed.
                if (Request["VersionNo"] != null)
                {
                    try { VN = Convert.ToInt32(Request["VersionNo"]); }
                    catch { }
                }
                VersionNo = VN.ToString();

                RootFolder = Request["RootFolder"] ?? "";
                ContentTypeId = Request["ContentTypeId"] ?? "";
                // Only an exact "1" gives "true"; a missing value or any other text gives "false".
                IsNewFolder = ((Request["Type"] ?? "") == "1") ? "true" : "false";

                // Check if we are in inline customization mode

                if (Request["_InLineCustomization"] == "1")
                {
                    DataServices srv2 = new DataServices();
                    FormTemplateResult result = srv2.GetFormDesign("http://sharepoint-dev.example", "BELRELIO PowerWebForms Customizations",  // Web/List where to store the custom definition
                                "http://sharepoint-dev.example", "PWF1", ContentTypeId, "", "", "", false);

                    // CUSTOMIZATION always ends up as JSON text, either the serialized template or
                    // the literal null.
                    if (string.IsNullOrEmpty(result.ErrorMessage))
                    {
                        System.Web.Script.Serialization.JavaScriptSerializer ss = new System.Web.Script.Serialization.JavaScriptSerializer();
                        CUSTOMIZATION = ss.Serialize(result.Template);
                    }
                    else
                        CUSTOMIZATION = "null";
                }
                else
                    CUSTOMIZATION = "null";
            }

            // This block is separate from the first-load block, so on a postback VersionNo,
            // RootFolder and the other first-load properties are not set. If the digest check
            // fails, nothing runs and ErrorMessage stays unset.
            if (Page.IsPostBack && SPUtility.ValidateFormDigest())
            {
                // CREATE OR UPDATE ITEM ON LIST

                ErrorMessage = "";
                try
                {
                    // Get parameters
                    string sUrl = Request["SYS_LIST_URL"];
                    if (sUrl == null) sUrl = "";
                    string sListName = Request["SYS_LIST_NAME"] ?? "";
                    string sID = Request["SYS_ID"] ?? "";

                    using (SPSite site = new SPSite(sUrl))
                    {
                        using (SPWeb web = site.OpenWeb())
                        {
                            // This lets the writes made through this web object go through during
                            // the postback.
                            web.AllowUnsafeUpdates = true;

                            // If no list has this name, the indexer throws and the catch reports
                            // it under the "Deleting" stage.
                            SPList targetList = web.Lists[sListName];

                            // Find Item from ID. Easier to do it based on type of datasource
                            SPListItem targetItem = null;
                            // Lists with an external data source are looked up by their string
                            // identifier; other lists are looked up by numeric ID, where a
                            // non-numeric SYS_ID throws into the catch.
                            if (Utils.HasExternalDataSource(targetList))
                            {
                                targetItem = Utils.GetExternalListItem(targetList, sID);
                            }
                            else
                            {
                                targetItem = Utils.GetListItem(targetList, Convert.ToInt32(sID));
                            }

                            sError = "Deleting";
                            // If no item is found, nothing is changed and no error message is set.
                            if (targetItem != null)
                            {
                                // First Delete any Attachments that need deleting
                                string sFilesToDelete = Request["SYS_ATTACHMENTS_TO_DELETE"] ?? "";
                                if (!string.IsNullOrEmpty(sFilesToDelete))
                                {
                                    // Empty entries are dropped, so "a.pdf;;b.doc;" deletes only
                                    // a.pdf and b.doc. sFile is set before each delete so a
                                    // failure names that file.
                                    foreach (string sDelete in sFilesToDelete.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries))
                                    {
                                        sFile = sDelete;
                                        targetItem.Attachments.Delete(sDelete);
                                    }
                                }

                                // Now add any new Attached Files

                                sError = "Uploading";
                                for (int Fileno = 0; Fileno < Request.Files.Count; Fileno++)
                                {
                                    HttpPostedFile file = Request.Files[Fileno];
                                    // File inputs left blank arrive with an empty FileName and are
                                    // skipped.
                                    if (!string.IsNullOrEmpty(file.FileName))
                                    {
                                        BinaryReader br = new BinaryReader(file.InputStream);
                                        byte[] data = br.ReadBytes((int)file.InputStream.Length);
                                        br.Close();

                                        // This strips any client-side path, so "C:\docs\a.pdf" is
                                        // stored as "a.pdf".
                                        sFile = Path.GetFileName(file.FileName);
                                        targetItem.Attachments.Add(sFile, data);
                                    }
                                }

                                // One Update call commits both the deletions and the additions
                                // made above.
                                targetItem.Update(); // Update Item
                            } // IF TargetItem

                            web.Close();
                        } // Using Web
                        site.Close();
                    } // using site
                } // try
                catch (Exception exp2)
                {
                    // For example: "Error Uploading File a.pdf : <br>" followed by the exception
                    // text. The <br> means the message carries HTML markup.
                    ErrorMessage = "Error " + sError + " File " + sFile + " : <br>" + exp2.Message;
                }
            }
        }
    }
}
