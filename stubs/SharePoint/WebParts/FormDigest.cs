// Stand-in for SharePoint's security validation (Microsoft.SharePoint.WebControls.FormDigest): the control writes the
// hidden __REQUESTDIGEST field of its form, a keyed hash of the request's user and the time it was made; a post is
// valid (SPUtility.ValidateFormDigest) while it carries such a field made for its user within the last 30 minutes.
using System;
using System.Globalization;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using System.Web.UI;

namespace Microsoft.SharePoint.WebControls
{
    public class FormDigest : Control
    {
        private static readonly byte[] key = Guid.NewGuid().ToByteArray();
        private const int TimeoutSeconds = 1800;
        private const string TimeFormat = "dd MMM yyyy HH:mm:ss' -0000'";

        protected override void Render(HtmlTextWriter writer)
        {
            writer.Write("<input type=\"hidden\" name=\"__REQUESTDIGEST\" id=\"__REQUESTDIGEST\" value=\"" + HttpUtility.HtmlAttributeEncode(Digest(DateTime.UtcNow)) + "\" />");
        }

        private static string Digest(DateTime madeAt)
        {
            string time = madeAt.ToString(TimeFormat, CultureInfo.InvariantCulture);
            using (var hash = new HMACSHA256(key))
                return "0x" + BitConverter.ToString(hash.ComputeHash(Encoding.UTF8.GetBytes(UserOfRequest() + "|" + time))).Replace("-", "") + "," + time;
        }

        private static string UserOfRequest()
        {
            HttpContext context = HttpContext.Current;
            return context != null && context.User != null && context.User.Identity.IsAuthenticated ? context.User.Identity.Name : "";
        }

        /// <summary>Whether the current request carries a digest that this farm made for its user and that has not expired.</summary>
        internal static bool IsValid()
        {
            string value = HttpContext.Current == null ? null : HttpContext.Current.Request.Form["__REQUESTDIGEST"];
            int comma = value == null ? -1 : value.IndexOf(',');
            DateTime madeAt;
            if (comma < 0 || !DateTime.TryParseExact(value.Substring(comma + 1), TimeFormat, CultureInfo.InvariantCulture,
                    DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out madeAt))
                return false;
            return Digest(madeAt) == value && (DateTime.UtcNow - madeAt).TotalSeconds <= TimeoutSeconds;
        }
    }
}
