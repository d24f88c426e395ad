// Stand-in for Microsoft.SharePoint.Utilities: e-mail through System.Net.Mail into the pickup folder that the
// farm file's OutgoingMail element names, the hive folder (SHAREPOINT_HIVE), people search over the site
// collection's users and groups and the farm's user profiles, the check of a post's security digest, and SharePoint's
// URL character rules.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Web;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Utilities
{
    public static class SPUtility
    {
        /// <summary>The folder of the SharePoint hive (SHAREPOINT_HIVE), or the named folder below it.</summary>
        public static string GetGenericSetupPath(string subdir)
        {
            string hive = Environment.GetEnvironmentVariable("SHAREPOINT_HIVE");
            if (string.IsNullOrEmpty(hive))
                hive = Path.Combine(Path.GetTempPath(), "sharepoint-hive");
            return string.IsNullOrEmpty(subdir) ? hive : Path.Combine(hive, subdir.Replace('\\', Path.DirectorySeparatorChar).TrimStart(Path.DirectorySeparatorChar));
        }

        /// <summary>Whether the posted form carries a valid security digest (the __REQUESTDIGEST field that the
        /// FormDigest control writes).</summary>
        public static bool ValidateFormDigest()
        {
            return Microsoft.SharePoint.WebControls.FormDigest.IsValid();
        }

        /// <summary>Sends the mail through the farm's outgoing mail settings (OutgoingMail PickupFolder, From);
        /// false when the farm has none or the mail could not be delivered.</summary>
        public static bool SendEmail(SPWeb web, bool fAppendHtmlTag, bool fHtmlEncode, string to, string subject, string htmlBody)
        {
            XElement settings = FarmStore.Root.Element("OutgoingMail");
            if (settings == null || string.IsNullOrEmpty(to))
                return false;
            string folder = FarmStore.Attr(settings, "PickupFolder");
            if (folder == "")
                return false;
            folder = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(FarmStore.FilePath)), folder);
            try
            {
                Directory.CreateDirectory(folder);
                string body = fHtmlEncode ? HttpUtility.HtmlEncode(htmlBody) : htmlBody;
                if (fAppendHtmlTag)
                    body = "<html><body>" + body + "</body></html>";
                using (var message = new MailMessage { From = new MailAddress(FarmStore.Attr(settings, "From", "sharepoint@localhost")), Subject = subject, Body = body, IsBodyHtml = true })
                using (var client = new SmtpClient { DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, PickupDirectoryLocation = folder })
                {
                    foreach (string address in to.Split(new[] { ';', ',' }, StringSplitOptions.RemoveEmptyEntries))
                        message.To.Add(address.Trim());
                    client.Send(message);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>The site users, site groups and directory people (user profiles) whose login, name or e-mail holds the input.</summary>
        public static IList<SPPrincipalInfo> SearchPrincipals(SPWeb web, string input, SPPrincipalType scopes, SPPrincipalSource sources, SPUserCollection usersContainer, int maxCount, out bool reachedMaxCount)
        {
            Func<string, bool> fits = text => (text ?? "").IndexOf(input ?? "", StringComparison.OrdinalIgnoreCase) >= 0;
            var found = new List<SPPrincipalInfo>();
            if ((scopes & SPPrincipalType.User) != 0)
            {
                foreach (SPUser user in web.AllUsers)
                    if (fits(user.LoginName) || fits(user.Name) || fits(user.Email))
                        found.Add(new SPPrincipalInfo(user.ID, user.LoginName, user.Name, user.Email, false));
                foreach (XElement profile in SPWeb.UserProfilesOf())
                {
                    string account = FarmStore.Attr(profile, "AccountName");
                    string name = SPUser.ProfileValue(profile, "PreferredName") ?? account;
                    string email = SPUser.ProfileValue(profile, "WorkEmail") ?? "";
                    if ((fits(account) || fits(name) || fits(email)) && !found.Any(p => SPUser.Matches(p.LoginName, account)))
                        found.Add(new SPPrincipalInfo(-1, account, name, email, false));
                }
            }
            if ((scopes & SPPrincipalType.SharePointGroup) != 0)
                foreach (SPGroup group in web.SiteGroups)
                    if (fits(group.Name))
                        found.Add(new SPPrincipalInfo(group.ID, group.Name, group.Name, group.DistributionGroupEmail, true));
            reachedMaxCount = found.Count > maxCount;
            return found.Take(maxCount).ToList();
        }
    }

    public static class SPEncode
    {
        /// <summary>Whether SharePoint allows the character in a URL (file or folder name).</summary>
        public static bool IsLegalCharInUrl(char ch)
        {
            return ch >= ' ' && ch != 0x7f && "\"#%&*:<>?\\/{|}~".IndexOf(ch) < 0;
        }
    }
}
