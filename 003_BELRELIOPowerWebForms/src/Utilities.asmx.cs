/*
 * Lets script clients send email through SharePoint to an address, to a site user by ID, or to a
 * site group by name. Each web method opens the web at the given URL, logs its title, and hands
 * the sending to the matching Utils helper inside RunWithElevatedPrivileges, returning the
 * helper's boolean as Success. Any exception, including a failure to open the site, is logged and
 * returned as Success false with the message.
 */
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Net.Mail;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.Services;
using BELRELIO.PowerWebForms.Licencing;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.SharePoint.Utilities;
using Microsoft.SharePoint.WebControls;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Summary description for Utilities
    /// </summary>
    [WebService(Namespace = "http://webforms.example/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [ToolboxItem(false)]
    [System.Web.Script.Services.ScriptService]
    public class Utilities : System.Web.Services.WebService
    {
        [WebMethod]
        public BoolResult SendEmail(string url, string to, string subject, string body)
        {
            try
            {                
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        Utils.Debug("Utilities.SendEmail: Web = " + web.Title);
                        // Assigned inside the elevated delegate and read after it returns, since
                        // that delegate returns no value; it stays false if the helper does not
                        // run.
                        bool ok = false;
                        SPSecurity.RunWithElevatedPrivileges(delegate()
                        {
                            ok = Utils.SendEmail(web, to, subject, body);
                        });
                        return new BoolResult() { Success = ok };
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the outer exception's message is logged and returned; inner exceptions are
                // not unwrapped, unlike in the Users service.
                Utils.Error("Utilities.SendEmail: Error Sending Email : " + ex.Message);
                return new BoolResult() { Success = false, ErrorMessage = ex.Message };
            }
        }

        /// <summary>
        /// Same flow as SendEmail, with the recipient given as a site user ID and passed with the
        /// web to Utils.SendEmailToUser.
        /// </summary>
        [WebMethod]
        public BoolResult SendEmailToUser(string url, int UserID, string subject, string body)
        {
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        Utils.Debug("Utilities.SendEmailToUser: Web = " + web.Title);
                        bool ok = false;
                        SPSecurity.RunWithElevatedPrivileges(delegate()
                        {
                            ok = Utils.SendEmailToUser(web, UserID, subject, body);
                        });
                        return new BoolResult() { Success = ok };
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.Error("Utilities.SendEmailToUser: Error Sending Email : " + ex.Message);
                return new BoolResult() { Success = false, ErrorMessage = ex.Message };
            }
        }

        /// <summary>
        /// Same flow again, passing the group name with the web to Utils.SendEmailToGroup.
        /// </summary>
        [WebMethod]
        public BoolResult SendEmailToGroup(string url, string GroupName, string subject, string body)
        {
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        Utils.Debug("Utilities.SendEmailToGroup: Web = " + web.Title);
                        bool ok = false;
                        SPSecurity.RunWithElevatedPrivileges(delegate()
                        {
                            ok = Utils.SendEmailToGroup(web, GroupName, subject, body);
                        });
                        return new BoolResult() { Success = ok };
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.Error("Utilities.SendEmailToGroup: Error Sending Email : " + ex.Message);
                return new BoolResult() { Success = false, ErrorMessage = ex.Message };
            }
        }
    }
}
