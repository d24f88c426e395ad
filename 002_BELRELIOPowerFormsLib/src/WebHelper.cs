using System;
using System.Net;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Posts to a URL and hands on the text it answers.
    /// </summary>
    public class WebHelper
    {
        /// <summary>
        /// Raised with the answer when the post succeeded.
        /// </summary>
        public event PostCompletedEventHandler PostCompleted;

        public void Post(string url)
        {
            WebClient client = new WebClient();
            client.UploadStringCompleted += (s, e) =>
            {
                if (e.Error == null && PostCompleted != null)
                {
                    PostCompleted(this, e.Result);
                }
            };
            client.UploadStringAsync(new Uri(url, UriKind.RelativeOrAbsolute), "POST", "");
        }
    }
}
