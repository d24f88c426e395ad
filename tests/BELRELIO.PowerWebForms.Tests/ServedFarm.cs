/*
 * Starts the server through stubs/IIS/serve.sh on a free loopback port, against a copy of the seed
 * farm file that each instance writes into its own temp folder, and offers HTTP helpers that
 * return the answer's text. The constructor works in a fixed order: it picks the port, builds the
 * URL and writes farm.xml with that URL. When a web.config edit is given, it also prepares a
 * private server source folder before calling Serve("start"). Serve passes the port, the web root,
 * the farm file and the optional source and build folders to the script through environment
 * variables. Dispose runs the script's stop mode and removes the folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Xml.Linq;
using Xunit;

// The farm file is named by a process-wide environment variable: test classes run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>
    /// The server served the README's way (stubs/IIS/serve.sh) on a free port, over a farm file of the
    /// test's own: the seed farm with the lists the test gives added to its root web.
    /// </summary>
    public sealed class ServedFarm : IDisposable
    {
        /// <summary>
        /// Path under the site URL where the served .asmx and .aspx pages live; Soap, Json and
        /// Digest put it in front of the page name.
        /// </summary>
        public const string Layouts = "_layouts/BELRELIO/PowerWebForms/";
        /// <summary>
        /// A fresh folder for each instance, holding farm.xml, the web root and the optional server
        /// source; the people tests also read a "mail" folder inside it.
        /// </summary>
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "served-farm-" + Guid.NewGuid().ToString("N"));
        public readonly string FarmFile;
        public readonly string Url;
        /// <summary>
        /// Chosen in the constructor and handed to the script as PORT.
        /// </summary>
        private readonly int port;

        public static string RepositoryRoot
        {
            get
            {
                // Walks up from the test assembly's folder until it finds the folder that holds
                // the solution file. TrimEnd is needed because GetDirectoryName of "a/b/" returns
                // "a/b" and would not move up.
                string dir = AppDomain.CurrentDomain.BaseDirectory;
                while (!File.Exists(Path.Combine(dir, "BELRELIO.PowerWebForms.sln")))
                    dir = Path.GetDirectoryName(dir.TrimEnd('/'));
                return dir;
            }
        }

        /// <param name="listsXml">List elements for the root web, in the farm file's form.</param>
        /// <param name="webConfig">When given, edits the server's web.config served in the test's web root.</param>
        public ServedFarm(string listsXml = "", Action<XElement> edit = null, Action<XElement> webConfig = null)
        {
            Directory.CreateDirectory(Folder);
            // Port 0 lets the system pick a free port. The listener is stopped right away so that
            // the script can bind that port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            Url = "http://127.0.0.1:" + port + "/";

            // The first WebApplication gets this instance's URL, so the URLs the server builds
            // from the farm point at the chosen port.
            XElement farm = XElement.Load(Path.Combine(RepositoryRoot, "stubs/SharePoint/farm.xml"));
            farm.Descendants("WebApplication").First().SetAttributeValue("Url", Url);
            // An empty string adds no lists. The fragment is wrapped in a Lists element only so
            // that several sibling List elements parse as one document. Its children then go into
            // the Lists element of the first Web.
            if (listsXml != "")
                farm.Descendants("Web").First().Element("Lists").Add(XElement.Parse("<Lists>" + listsXml + "</Lists>").Elements());
            // Runs after the lists are added and before the save, so the edit sees the whole farm
            // and can add top-level elements, as the people fixture does.
            edit?.Invoke(farm);
            FarmFile = Path.Combine(Folder, "farm.xml");
            farm.Save(FarmFile);
            if (webConfig != null)
            {
                // a server source folder of the test's own: the edited web.config beside a copy of the server's Layouts
                string source = Path.Combine(RepositoryRoot, "003_BELRELIOPowerWebForms/src");
                // These two fields are set only here. Serve passes SERVER_SRC and BUILD_DIR only
                // when serverSource is not null, so without a web.config edit the script keeps its
                // own defaults.
                serverSource = Path.Combine(Folder, "src");
                Directory.CreateDirectory(serverSource);
                XElement config = XElement.Load(Path.Combine(source, "web.config"));
                webConfig(config);
                config.Save(Path.Combine(serverSource, "web.config"));
                // WaitForExit makes sure the copy of Layouts is complete before the server starts.
                // The built binaries are still taken from the repository's build folder.
                Process.Start("cp", "-r \"" + Path.Combine(source, "Layouts") + "\" \"" + Path.Combine(serverSource, "Layouts") + "\"").WaitForExit();
                buildDirectory = Path.Combine(source, "bin/Debug/net48");
            }
            // Comes last because the script reads the farm file and the optional source folder,
            // which must already exist.
            Serve("start");
        }

        private readonly string serverSource;
        private readonly string buildDirectory;

        private void Serve(string mode)
        {
            // Runs the script from the repository root with "start" or "stop", capturing both of
            // its output streams.
            var start = new ProcessStartInfo("bash", "stubs/IIS/serve.sh " + mode)
            {
                WorkingDirectory = RepositoryRoot,
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            start.EnvironmentVariables["PORT"] = port.ToString();
            start.EnvironmentVariables["WEB_ROOT"] = Path.Combine(Folder, "root");
            start.EnvironmentVariables["SHAREPOINT_FARM"] = FarmFile;
            if (serverSource != null)
            {
                start.EnvironmentVariables["SERVER_SRC"] = serverSource;
                start.EnvironmentVariables["BUILD_DIR"] = buildDirectory;
            }
            using (Process process = Process.Start(start))
            {
                // Standard output is read to its end before standard error. The combined text goes
                // into the exception when the exit code is not zero.
                string output = process.StandardOutput.ReadToEnd() + process.StandardError.ReadToEnd();
                process.WaitForExit();
                if (process.ExitCode != 0)
                    throw new InvalidOperationException("serve.sh " + mode + " failed: " + output);
            }
        }

        /// <summary>The farm file as the server left it.</summary>
        public XElement Farm { get { return XElement.Load(FarmFile); } }

        /// <summary>A SOAP 1.1 call; the parameters are the method element's children. Returns the response body's first element.</summary>
        public XElement Soap(string asmx, string ns, string method, string parametersXml)
        {
            // The method element declares the service namespace as its default, so the parameter
            // elements inside it take that namespace unless they declare their own.
            string envelope = "<?xml version='1.0' encoding='utf-8'?><soap:Envelope xmlns:soap='http://schemas.xmlsoap.org/soap/envelope/'><soap:Body>"
                + "<" + method + " xmlns='" + ns + "'>" + parametersXml + "</" + method + "></soap:Body></soap:Envelope>";
            string answer = Post(Layouts + asmx, "text/xml; charset=utf-8", envelope, "\"" + ns + method + "\"");
            // Single throws unless the answer has exactly one SOAP Body. The first child of the
            // Body is usually the method's response element.
            return XElement.Parse(answer).Descendants(XName.Get("Body", "http://schemas.xmlsoap.org/soap/envelope/")).Single().Elements().First();
        }

        /// <summary>A call to a script service's JSON form; returns the answer's text.</summary>
        public string Json(string asmx, string method, string json)
        {
            // The JSON form names the method as a path segment after the .asmx page and sends no
            // SOAPAction.
            return Post(Layouts + asmx + "/" + method, "application/json; charset=utf-8", json, null);
        }

        public string Post(string path, string contentType, string body, string soapAction)
        {
            var request = (HttpWebRequest)WebRequest.Create(Url + path);
            request.Method = "POST";
            request.ContentType = contentType;
            if (soapAction != null)
                request.Headers["SOAPAction"] = soapAction;
            // The body is always sent as UTF-8, matching the charset given in the content types
            // the helpers build.
            byte[] bytes = Encoding.UTF8.GetBytes(body);
            using (Stream stream = request.GetRequestStream())
                stream.Write(bytes, 0, bytes.Length);
            return Read(request);
        }

        /// <summary>A POST with extra headers, each "Name: value".</summary>
        public string Send(string path, string contentType, byte[] body, params string[] headers)
        {
            var request = (HttpWebRequest)WebRequest.Create(Url + path);
            request.Method = "POST";
            request.ContentType = contentType;
            foreach (string header in headers)
                request.Headers[header.Substring(0, header.IndexOf(':'))] = header.Substring(header.IndexOf(':') + 1).Trim();
            using (Stream stream = request.GetRequestStream())
                stream.Write(body, 0, body.Length);
            return Read(request);
        }

        /// <summary>The security digest (__REQUESTDIGEST) that a served page gives its form.</summary>
        public string Digest()
        {
            string page = Get(Layouts + "BELRELIOPowerWebFormsController.aspx");
            // Finds the first value=" after the __REQUESTDIGEST name, and the +7 skips the seven
            // characters of value=". The digest is the text up to the next quote, HTML-decoded.
            int start = page.IndexOf("value=\"", page.IndexOf("name=\"__REQUESTDIGEST\"")) + 7;
            return WebUtility.HtmlDecode(page.Substring(start, page.IndexOf('"', start) - start));
        }

        /// <summary>A multipart/form-data post of form fields (name, value pairs) and files (field name, file name, text).</summary>
        public string PostForm(string path, string[] fields, params string[] files)
        {
            // fields is read as flat name/value pairs and files as flat triples. The random
            // boundary keeps field text from matching it.
            string boundary = "----served" + Guid.NewGuid().ToString("N");
            var body = new StringBuilder();
            for (int i = 0; i < fields.Length; i += 2)
                body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + fields[i] + "\"\r\n\r\n" + fields[i + 1] + "\r\n");
            for (int i = 0; i < files.Length; i += 3)
                body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + files[i] + "\"; filename=\"" + files[i + 1] + "\"\r\n"
                    + "Content-Type: application/octet-stream\r\n\r\n" + files[i + 2] + "\r\n");
            // The closing boundary ends with "--" and marks the end of the multipart body.
            body.Append("--" + boundary + "--\r\n");
            return Send(path, "multipart/form-data; boundary=" + boundary, Encoding.UTF8.GetBytes(body.ToString()));
        }

        public string Get(string path)
        {
            return Read((HttpWebRequest)WebRequest.Create(Url + path));
        }

        private static string Read(HttpWebRequest request)
        {
            try
            {
                // Returns the body both for success and for HTTP error status codes. A
                // WebException that carries no response, such as a refused connection, still
                // propagates.
                using (var response = (HttpWebResponse)request.GetResponse())
                using (var reader = new StreamReader(response.GetResponseStream()))
                    return reader.ReadToEnd();
            }
            catch (WebException failure) when (failure.Response != null)
            {
                using (var reader = new StreamReader(failure.Response.GetResponseStream()))
                    return reader.ReadToEnd();
            }
        }

        public void Dispose()
        {
            // The server is stopped before the folder is deleted. An IOException from the delete
            // is ignored, so Dispose does not fail over leftover files.
            Serve("stop");
            try { Directory.Delete(Folder, true); } catch (IOException) { }
        }
    }
}
