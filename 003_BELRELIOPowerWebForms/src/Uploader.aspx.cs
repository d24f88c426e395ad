/*
 * Takes a posted upload from a form page, writes the files into SharePoint and replies with a
 * script that calls back into the parent window's form object. Page_Load acts only on a POST with
 * a valid form digest, then picks a path from the CONTROL field. Without it, attachments on one
 * list item are deleted and added. With it, each file goes into a document library through
 * DataServices along with posted metadata. Request field names are built from the form id, or the
 * form id plus the control id. Both paths keep the current file name and action in fields so that
 * their catch blocks can name the file that failed.
 */
using System;
using System.Web.UI;
using System.IO;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;



namespace BELRELIO.PowerWebForms
    {
    public class Uploader : System.Web.UI.Page
        {
        protected HtmlForm form1;
        protected Label lbl_Message;

        /// <summary>
        /// The document library path appends one line per failed file here, each ending in
        /// "&lt;br&gt;". Both catch blocks overwrite it with the exception text.
        /// </summary>
        public string ErrorMessage { get; set; }
        public string RootFolder { get; set; }
        public string VersionNo { get; set; }
        public string Script { get; set; }

        protected void Page_Load(object sender, EventArgs e)
            {
            // Any other request, or a POST whose digest fails validation, only renders the page.
            if (Request.RequestType == "POST" && SPUtility.ValidateFormDigest())
                {
                string form_id = Request["FORM_ID"] ?? "";
                string control_id = Request["CONTROL"] ?? "";
                lbl_Message.Text = "Uploading...";
                // A missing CONTROL field becomes an empty string, so it also selects the
                // attachment path.
                if (string.IsNullOrEmpty(control_id))
                    {
                    UploadListItemAttachments(form_id);
                }
                else
                    {
                    UploadFileInDocLib(form_id, control_id);
                    }
                }
            }

        /// <summary>
        /// Set before each SharePoint call so that a catch block can report which file and step
        /// failed. Only UploadListItemAttachments changes currentAction.
        /// </summary>
        private string currentFileName = "";
        private string currentAction = "Deleting";

        private void UploadListItemAttachments(string form_id)
            {
            try
                {
                // A missing list URL ends the method without writing any script, so the parent
                // page gets no callback.
                string webUrl = Request["SYS_LIST_URL_" + form_id] ?? "";
                if (string.IsNullOrEmpty(webUrl))
                    return;
                string list_name = Request["SYS_LIST_NAME_" + form_id] ?? "";
                string ItemID = Request["SYS_ID_" + form_id] ?? "";
                using (SPSite spSite = new SPSite(webUrl))
                    {
                    using (SPWeb spWeb = spSite.OpenWeb())
                        {
                        spWeb.AllowUnsafeUpdates = true;
                        SPList spList = spWeb.Lists[list_name];
                        SPListItem listItem = null;
                        // External lists are searched by the raw ID string. Other lists need
                        // ItemID to parse as an int, such as "12". A non-numeric value throws and
                        // is reported through the catch with action "Deleting".
                        if (Utils.HasExternalDataSource(spList))
                            listItem = Utils.GetExternalListItem(spList, ItemID);
                        else
                            listItem = Utils.GetListItem(spList, Convert.ToInt32(ItemID));
                        currentAction = "Deleting";
                        // If no item is found, nothing is deleted or added, but the success script
                        // is still written.
                        if (listItem != null)
                            {
                            // Delete Attachments
                            string deletedAttachments = Request["SYS_ATTACHMENTS_TO_DELETE_" + form_id] ?? "";
                            if (!string.IsNullOrEmpty(deletedAttachments))
                                {
                                // Names are separated by semicolons and empty entries are dropped,
                                // so "a.txt;;b.pdf;" deletes a.txt and then b.pdf.
                                foreach (string itemFileName in deletedAttachments.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries))
                                    {
                                    currentFileName = itemFileName;
                                    listItem.Attachments.Delete(itemFileName);
                                    }
                                }
                            currentAction = "Uploading";
                            // Upload Attachments
                            int index = 0;
                            // Request.Files can hold inputs for other forms and controls. Only
                            // keys equal to "SYS_FILES_" plus form_id are used, for example
                            // "SYS_FILES_F1" for form F1. File inputs left empty arrive with an
                            // empty FileName and are skipped.
                            while (index < Request.Files.Count)
                                {
                                if (Request.Files.AllKeys[index] == "SYS_FILES_" + form_id)
                                    {
                                    HttpPostedFile file = Request.Files[index];
                                    if (!string.IsNullOrEmpty(file.FileName))
                                        {
                                        BinaryReader reader = new BinaryReader(file.InputStream);
                                        // The whole file is read into memory. The stream length is
                                        // cast to int for ReadBytes.
                                        byte[] content = reader.ReadBytes((int)file.InputStream.Length);
                                        reader.Close();
                                        // GetFileName strips any client-side path, so
                                        // "C:\docs\a.txt" becomes "a.txt" before
                                        // Utils.CleanFileName is applied.
                                        currentFileName = Path.GetFileName(file.FileName);
                                        currentFileName = Utils.CleanFileName(currentFileName);
                                        listItem.Attachments.Add(currentFileName, content);
                                        }
                                    }
                                index++;
                                }
                            // The queued deletions and additions are committed with a single
                            // SystemUpdate(false) call after all files are processed.
                            listItem.SystemUpdate(false);
                            }
                        spWeb.Close();
                        }
                    spSite.Close();
                    }
                // On success, OnFileHandlingCompleted is called with no argument. The form id is
                // JavaScript-encoded so it fits inside the quoted string.
                Script = "<script language='javascript'>var form = parent.pf.GetForm('" + HttpUtility.JavaScriptStringEncode(form_id) + "'); form.OnFileHandlingCompleted();</script>";
                Response.Write(Script);
                }
            catch (Exception ex)
                {
                ErrorMessage = "Error " + currentAction + " File " + currentFileName + " : <br>" + ex.Message;
                // In the message, single quotes are backslash-escaped and newlines flattened so it
                // can sit in a single-quoted JavaScript argument. The result is then HTML-encoded.
                Script = "<script language='javascript'>var form = parent.pf.GetForm('" + HttpUtility.JavaScriptStringEncode(form_id) + "'); form.OnFileHandlingCompleted('" + Server.HtmlEncode(ErrorMessage.Replace("'", "\\'").Replace("\n", " ")) + "');</script>";
                Response.Write(Script);
                }
            }

        private void UploadFileInDocLib(string form_id, string control_id)
            {
            // Declared outside the try so that the catch block can still report the IDs of files
            // uploaded before the failure.
            string ids = "";
            try
                {
                // With form "F1" and control "C3" this gives "F1_C3", so the fields read are named
                // like "URL_F1_C3" and "FILE_ADD_F1_C3".
                string ctrlIns = form_id + "_" + control_id;
                string webUrl = Request["URL_" + ctrlIns] ?? "";
                // A missing URL or library name returns without any script.
                if (string.IsNullOrEmpty(webUrl))
                    return;
                string documentLibraryName = Request["LIST_" + ctrlIns] ?? "";
                if (string.IsNullOrEmpty(documentLibraryName))
                    return;
                string documentLibraryFolder = Request["FOLDER_" + ctrlIns] ?? "";
                // Only a value that upper-cases to "TRUE" turns overwriting on.
                bool overwrite = (Request["OVERWRITE_" + ctrlIns] ?? "").ToUpper() == "TRUE";
                using (SPSite spSite = new SPSite(webUrl))
                    {
                    using (SPWeb spWeb = spSite.OpenWeb())
                        {
                        spWeb.AllowUnsafeUpdates = true;
                        // DataServices uploads each file using webUrl. It is not handed the spWeb
                        // opened above.
                        DataServices dataServices = new DataServices();
                        int index = 0;
                        while (index < Request.Files.Count)
                            {
                            if (Request.Files.AllKeys[index] == "FILE_ADD_" + ctrlIns)
                                {
                                HttpPostedFile file = Request.Files[index];
                                if (!string.IsNullOrEmpty(file.FileName))
                                    {
                                    BinaryReader reader = new BinaryReader(file.InputStream);
                                    byte[] content = reader.ReadBytes((int)file.InputStream.Length);
                                    reader.Close();
                                    // get metadata count
                                    string sMetadataCount = Request["VALUE_" + ctrlIns + "_COUNT"];
                                    int metadataCount = 0;
                                    if (!string.IsNullOrEmpty(sMetadataCount))
                                        metadataCount = Convert.ToInt32(sMetadataCount);
                                    // get all metadata
                                    ListItem metadata = new ListItem();
                                    currentFileName = Path.GetFileName(file.FileName);
                                    // Fields are applied in index order, so their effects stack.
                                    // For "report.pdf", a "_prefix" of "X_" gives "X_report.pdf",
                                    // and a later "_suffix" of "_v2" then gives "X_report_v2.pdf".
                                    // Those two names are matched case-insensitively. Any other
                                    // field name becomes a metadata value on the uploaded item.
                                    for (int i = 0; i < metadataCount; i++)
                                        {
                                        string fieldName = Request.Form["FIELDNAME_" + ctrlIns + "_" + i.ToString()];
                                        string fieldValue = Request.Form["VALUE_" + ctrlIns + "_" + i.ToString()];
                                        if (fieldName.ToLowerInvariant() == "_prefix")
                                            currentFileName = fieldValue + currentFileName;
                                        else
                                            if (fieldName.ToLowerInvariant() == "_suffix")
                                                {
                                                string leftPart = Path.GetFileNameWithoutExtension(currentFileName);
                                                string rightPart = Path.GetExtension(currentFileName);
                                                currentFileName = leftPart + fieldValue + rightPart;
                                                }
                                            else
                                                metadata.SetValue(fieldName, fieldValue);
                                        }
                                    ListItemResult result = dataServices.UploadInDocumentLibrary(webUrl, documentLibraryName, documentLibraryFolder, currentFileName, content, metadata, overwrite);
                                    // A failed file adds its message and the loop goes on to the
                                    // next file. A successful one adds its ID to a
                                    // semicolon-separated list, such as "14;15".
                                    if (!string.IsNullOrEmpty(result.ErrorMessage))
                                        ErrorMessage += result.ErrorMessage + "<br>";
                                    else
                                        {
                                        if (!string.IsNullOrEmpty(ids))
                                            ids += ";";
                                        ids += result.ListItem.GetValue("ID");
                                        }
                                    }
                                }
                            index++;
                            }
                        spWeb.Close();
                        }
                    spSite.Close();
                    }
                // OnUploadCompleted receives an empty error string when every file succeeded,
                // otherwise the collected messages. In both cases the ID list is passed as the
                // second argument.
                if (string.IsNullOrEmpty(ErrorMessage))
                    {
                    Script = "<script language='javascript'>var form = parent.pf.GetForm('" + HttpUtility.JavaScriptStringEncode(form_id) + "');var c = form.FormTemplate.GetControl('" + HttpUtility.JavaScriptStringEncode(control_id) + "');c.InputControl.OnUploadCompleted('', '" + ids + "');</script>";
                    Response.Write(Script);
                    }
                else
                    {
                    Script = "<script language='javascript'>var form = parent.pf.GetForm('" + HttpUtility.JavaScriptStringEncode(form_id) + "');var c = form.FormTemplate.GetControl('" + HttpUtility.JavaScriptStringEncode(control_id) + "');c.InputControl.OnUploadCompleted('" + Server.HtmlEncode(ErrorMessage.Replace("'", "\\'").Replace("\n", " ")) + "','" + ids + "');</script>";
                    Response.Write(Script);
                    }
                }
            catch (Exception ex)
                {
                // Replaces any per-file messages gathered so far with the exception text, while
                // still passing the IDs already collected.
                ErrorMessage = "Error " + currentAction + " File " + currentFileName + " : <br>" + ex.Message;
                Script = "<script language='javascript'>var form = parent.pf.GetForm('" + HttpUtility.JavaScriptStringEncode(form_id) + "');var c = form.FormTemplate.GetControl('" + HttpUtility.JavaScriptStringEncode(control_id) + "');c.InputControl.OnUploadCompleted('" + Server.HtmlEncode(ErrorMessage.Replace("'", "\\'").Replace("\n", " ")) + "','" + ids + "');</script>";
                Response.Write(Script);
                }
            }
        }
    }
