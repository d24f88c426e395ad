/*
 * Serves helper actions picked by the "action" request value on a first, non-postback load: an
 * XSLT print view run with SharePoint elevated privileges, a verbatim HTML echo, and an Excel
 * download that ExportHelper builds from posted column and row data. A missing or unknown action
 * runs no code here, so the page renders as usual.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using Microsoft.SharePoint;

namespace BELRELIO.PowerWebForms
{
    public class Helper : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                string action = Request["action"] ?? "";

                // The action is compared after lowercasing, so "Print" and "PRINT" both match.
                if (action.ToLower() == "print")
                {
                    // RunWithElevatedPrivileges runs Print under the application pool identity
                    // instead of the current user.
                    SPSecurity.RunWithElevatedPrivileges(delegate()
                    {
                        Print();
                    });
                }
                else if (action.ToLower() == "print_html")
                {
                    PrintHtml();
                }
                else if (action.ToLower() == "excel_export")
                {
                    ExportToExcel();
                }
            }
        }

        private void ExportToExcel()
        {
            try
            {
                string columns = Request["pwfexcelexportcolumns"] ?? "";
                string data = Request["pwfexcelexportdata"] ?? "";
                string sheetName = Request["pwfexcelexportsheetname"] ?? "";
                string fileName = Request["pwfexcelexportfilename"] ?? "";

                if (string.IsNullOrEmpty(fileName)) fileName = "ExcelExport";

                // A file name without a dot gets ".xls", so "report" becomes "report.xls", while
                // "report.v2" is kept as it is.
                if (!fileName.Contains(".")) fileName += ".xls";

                ExportHelper.GridColumn[] cols = ExportHelper.DeserializeGridColumns(columns);

                Dictionary<string, string>[] datas = ExportHelper.DeserializeGridData(data);

                string excelXml = ExportHelper.GetExcelXML(cols, datas, sheetName, false);

                Response.ContentType = "application/vnd.ms-excel";
                Response.AddHeader("Content-Disposition", "attachment;filename=" + fileName);
                Response.Charset = "utf-8";

                Response.Write(excelXml);

                // CompleteRequest skips the remaining pipeline events without aborting the thread
                // the way Response.End does.
                HttpContext.Current.ApplicationInstance.CompleteRequest();
            }
            catch (Exception ex)
            {
                string errMsg = "Error while exporting to excel: " + ex.Message;
                // Single quotes are backslash-escaped and line breaks turned into spaces so the
                // message fits in a one-line JavaScript string, and the whole text is then
                // HTML-encoded.
                string alert = "<script>alert('" + Server.HtmlEncode(errMsg.Replace("'", "\\'").Replace("\n", " ").Replace("\r", " ")) + "');</script>";
                Response.Write(alert);
            }
        }

        private void Print()
        {
            string data = Request["data"] ?? "";
            string xsl = Request["xsl"] ?? "";

            if (string.IsNullOrEmpty(xsl))
            {
                // With no xsl given, PWFStandard.xslt from the page's own folder is used.
                xsl = Server.MapPath(".") + "\\PWFStandard.xslt";
            }

            if (!string.IsNullOrEmpty(xsl))
            {
                Response.AppendHeader("Content-Type", "text/html");
                Response.AppendHeader("X-XSS-Protection", "0");
                Response.ContentEncoding = System.Text.Encoding.UTF8;
                //// All responses must have charset set for output to work before .NET 4.0
                Response.Charset = "utf-8";

                Utils.Debug("XML for transformation: " + data);
                Response.Write(Utils.Print(data, xsl));
            }
            else
            {
                Response.Write("XSL transformation file not provided.");
            }

            // Response.End stops the page, so no page markup follows the transformed output.
            Response.End();
        }

        private void PrintHtml()
        {
            string data = Request["data"] ?? "";

            Response.AppendHeader("Content-Type", "text/html");
            Response.AppendHeader("X-XSS-Protection", "0");

            // The posted data is written back verbatim as the HTML response.
            Response.Write(data);            

            Response.End();
        }
    }
}
