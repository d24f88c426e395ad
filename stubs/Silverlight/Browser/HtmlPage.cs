// Stand-in for Silverlight's System.Windows.Browser.HtmlPage, HtmlWindow and HtmlDocument: the page that hosts the
// plug-in. On the desktop the "page" is the designer's window, and its address is the first absolute URL among the
// program's arguments (the address the host would have loaded, with the start parameters in its query string).
using System.Collections.Generic;
using System.Diagnostics;

namespace System.Windows.Browser
{
    public static class HtmlPage
    {
        static readonly HtmlWindow window = new HtmlWindow();
        static readonly HtmlDocument document = new HtmlDocument(FindDocumentUri(Environment.GetCommandLineArgs()));

        public static HtmlWindow Window
        {
            get { return window; }
        }

        public static HtmlDocument Document
        {
            get { return document; }
        }

        static Uri FindDocumentUri(string[] args)
        {
            foreach (string arg in args)
            {
                Uri uri;
                if (Uri.TryCreate(arg, UriKind.Absolute, out uri) && (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps))
                {
                    return uri;
                }
            }
            return null;
        }
    }

    public sealed class HtmlWindow
    {
        /// <summary>
        /// Runs a script of the page. The desktop host has no script engine: "window.close()" closes the
        /// designer's window, any other script is refused.
        /// </summary>
        public object Eval(string code)
        {
            string script = (code ?? "").Trim().TrimEnd(';').Replace(" ", "");
            if (script == "window.close()")
            {
                if (Application.Current != null && Application.Current.MainWindow != null)
                {
                    Application.Current.MainWindow.Close();
                }
                return null;
            }
            throw new NotSupportedException("The desktop host runs no page script: " + code);
        }

        /// <summary>
        /// Opens the address in a new browser window of the system (the target name and features of the
        /// page's window.open have no meaning there).
        /// </summary>
        public HtmlWindow Navigate(Uri navigateToUri, string target, string targetFeatures)
        {
            Process.Start(new ProcessStartInfo(navigateToUri.ToString()) { UseShellExecute = true });
            return null;
        }
    }

    public sealed class HtmlDocument
    {
        readonly Dictionary<string, string> queryString = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        internal HtmlDocument(Uri documentUri)
        {
            DocumentUri = documentUri;
            if (documentUri == null) return;
            foreach (string pair in documentUri.Query.TrimStart('?').Split('&'))
            {
                if (pair.Length == 0) continue;
                int eq = pair.IndexOf('=');
                string name = HttpUtility.UrlDecode(eq < 0 ? pair : pair.Substring(0, eq));
                string value = eq < 0 ? "" : HttpUtility.UrlDecode(pair.Substring(eq + 1));
                queryString[name] = value;
            }
        }

        public Uri DocumentUri { get; private set; }

        /// <summary>
        /// The parameters of the page's address; a name given twice keeps its last value.
        /// </summary>
        public IDictionary<string, string> QueryString
        {
            get { return queryString; }
        }
    }
}
