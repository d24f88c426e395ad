using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.IO;
using Microsoft.SharePoint;

namespace BELRELIO.PowerWebForms
{
    public partial class FileController : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;

        protected void Page_Load(object sender, EventArgs e)
        {
            if ((Request.Files != null) &&  (Request.Files.Count > 0) )
            {
                try
                {
                    for (int Fileno = 0; Fileno < Request.Files.Count; Fileno++)
                    {
                        // A key "attachments_12" gives sKey "12". A key shorter than the prefix
                        // makes Substring throw, which goes to the catch.
                        string sKey = Request.Files.AllKeys[Fileno].Substring("attachments_".Length);
                        HttpPostedFile file = Request.Files[Fileno];
                        byte[] data = (new BinaryReader(file.InputStream)).ReadBytes((int)file.InputStream.Length);
                        // For example, key "12" and upload "report.pdf" give Log\12_report.pdf.
                        string sTarget = Server.MapPath(".") + "\\Log\\" + sKey + "_" + Path.GetFileName(file.FileName);
                        if (!IsInFolder(Server.MapPath(".") + "\\Log\\", sTarget))
                            throw new IOException("Invalid file name");
                        // CreateNew throws if the file already exists. The catch then writes the
                        // message and stops, and files saved earlier in the loop stay on disk.
                        FileStream oStream = new FileStream(sTarget, FileMode.CreateNew);
                        oStream.Write(data, 0, data.Length);
                        oStream.Flush();
                        oStream.Close();
                    }
                }
                catch (Exception exp)
                {
                    Response.Write(exp.Message);
                    Response.End();
                }

                Response.End();
                return;
            }
            else
            {
                // Here to check for any files that we might need to delete
                foreach (string s in Request.Form.Keys)
                {
                    if (s.StartsWith("filenames_"))
                    {
                        // A field "filenames_12" with value "report.pdf" targets
                        // Log\12_report.pdf, the same name the upload branch creates.
                        string sFile = s.Substring("filenames_".Length) + "_" + Request.Form[s];
                        string sPath = Server.MapPath(".") + "\\Log\\" + sFile;
                        if (IsInFolder(Server.MapPath(".") + "\\Log\\", sPath) && File.Exists(sPath))
                        {
                            try
                            {
                                // Delete failures are ignored, so this branch returns no feedback.
                                File.Delete(sPath);
                            }
                            catch (Exception){}
                        }
                    }

                }
                Response.End();
            }
        }

        /// <summary>
        /// Resolves both paths with GetFullPath and compares prefixes without regard to case. The
        /// trailing separator keeps a sibling such as "Log2" from matching "Log", and "..\"
        /// segments are resolved before the check. Invalid path input returns false.
        /// </summary>
        private static bool IsInFolder(string sFolder, string sPath)
        {
            try
            {
                string sBase = Path.GetFullPath(sFolder);
                if (!sBase.EndsWith(Path.DirectorySeparatorChar.ToString()))
                    sBase += Path.DirectorySeparatorChar;
                return Path.GetFullPath(sPath).StartsWith(sBase, StringComparison.OrdinalIgnoreCase);
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
