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
        public const string Layouts = "_layouts/BELRELIO/PowerWebForms/";
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "served-farm-" + Guid.NewGuid().ToString("N"));
        public readonly string FarmFile;
        public readonly string Url;
        private readonly int port;

        public static string RepositoryRoot
        {
            get
            {
                string dir = AppDomain.CurrentDomain.BaseDirectory;
                while (!File.Exists(Path.Combine(dir, "BELRELIO.PowerWebForms.sln")))
                    dir = Path.GetDirectoryName(dir.TrimEnd('/'));
                return dir;
            }
        }

        /// <param name="listsXml">List elements for the root web, in the farm file's form.</param>
        public ServedFarm(string listsXml = "", Action<XElement> edit = null)
        {
            Directory.CreateDirectory(Folder);
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            Url = "http://127.0.0.1:" + port + "/";

            XElement farm = XElement.Load(Path.Combine(RepositoryRoot, "stubs/SharePoint/farm.xml"));
            farm.Descendants("WebApplication").First().SetAttributeValue("Url", Url);
            if (listsXml != "")
                farm.Descendants("Web").First().Element("Lists").Add(XElement.Parse("<Lists>" + listsXml + "</Lists>").Elements());
            edit?.Invoke(farm);
            FarmFile = Path.Combine(Folder, "farm.xml");
            farm.Save(FarmFile);
            Serve("start");
        }

        private void Serve(string mode)
        {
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
            using (Process process = Process.Start(start))
            {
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
            string envelope = "<?xml version='1.0' encoding='utf-8'?><soap:Envelope xmlns:soap='http://schemas.xmlsoap.org/soap/envelope/'><soap:Body>"
                + "<" + method + " xmlns='" + ns + "'>" + parametersXml + "</" + method + "></soap:Body></soap:Envelope>";
            string answer = Post(Layouts + asmx, "text/xml; charset=utf-8", envelope, "\"" + ns + method + "\"");
            return XElement.Parse(answer).Descendants(XName.Get("Body", "http://schemas.xmlsoap.org/soap/envelope/")).Single().Elements().First();
        }

        /// <summary>A call to a script service's JSON form; returns the answer's text.</summary>
        public string Json(string asmx, string method, string json)
        {
            return Post(Layouts + asmx + "/" + method, "application/json; charset=utf-8", json, null);
        }

        public string Post(string path, string contentType, string body, string soapAction)
        {
            var request = (HttpWebRequest)WebRequest.Create(Url + path);
            request.Method = "POST";
            request.ContentType = contentType;
            if (soapAction != null)
                request.Headers["SOAPAction"] = soapAction;
            byte[] bytes = Encoding.UTF8.GetBytes(body);
            using (Stream stream = request.GetRequestStream())
                stream.Write(bytes, 0, bytes.Length);
            return Read(request);
        }

        public string Get(string path)
        {
            return Read((HttpWebRequest)WebRequest.Create(Url + path));
        }

        private static string Read(HttpWebRequest request)
        {
            try
            {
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
            Serve("stop");
            try { Directory.Delete(Folder, true); } catch (IOException) { }
        }
    }
}
