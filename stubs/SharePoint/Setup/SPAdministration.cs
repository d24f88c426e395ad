// Stand-in for SharePoint's farm administration (Microsoft.SharePoint.Administration) as the setup calls it: the
// solution store (Farm/Solutions/Solution; the WSP files kept in the folder "<farm file>.solutions"), solution
// deployment as timer jobs that stsadm -o execadmsvcjobs runs, web applications with their site collections and
// web.config modifications, and the content service that writes those modifications into each web application's
// web.config (the folder its Path attribute names, relative to the farm file; by default
// VirtualDirectories/<port> beside the farm file; made from Setup/web.config, as SharePoint makes it for a new web
// application, when there is none).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using System.Xml.Linq;

[assembly: InternalsVisibleTo("stsadm")]

namespace Microsoft.SharePoint.Administration
{
    public partial class SPFarm
    {
        public SPSolutionCollection Solutions { get { return new SPSolutionCollection(); } }
    }

    public partial class SPSolutionCollection : IEnumerable
    {
        internal static XElement Store { get { return FarmStore.Child(FarmStore.Root, "Solutions"); } }

        /// <summary>The folder holding the WSP files of the solution store.</summary>
        internal static string Folder { get { return Path.GetFullPath(FarmStore.FilePath) + ".solutions"; } }

        /// <summary>The solution of that id, or null when the store holds none.</summary>
        public SPSolution this[Guid id]
        {
            get
            {
                XElement element = Store.Elements("Solution").FirstOrDefault(s => new Guid(FarmStore.Attr(s, "Id")) == id);
                return element == null ? null : new SPSolution(element);
            }
        }

        /// <summary>Adds the WSP to the solution store; its manifest.xml gives the solution's id.</summary>
        public SPSolution Add(string filename)
        {
            string name = Path.GetFileName(filename.Replace('\\', '/'));
            XElement manifest = SPSolution.ReadManifest(filename);
            Guid id = new Guid(FarmStore.Attr(manifest, "SolutionId"));
            lock (FarmStore.Sync)
            {
                if (this[id] != null || Store.Elements("Solution").Any(s => string.Equals(FarmStore.Attr(s, "Name"), name, StringComparison.OrdinalIgnoreCase)))
                    throw new SPException("A solution with the same name \"" + name + "\" or id \"" + id + "\" already exists in the solution store.");
                Directory.CreateDirectory(Folder);
                File.Copy(filename, Path.Combine(Folder, name), true);
                var element = new XElement("Solution", new XAttribute("Id", id), new XAttribute("Name", name));
                Store.Add(element);
                FarmStore.Save();
                return new SPSolution(element);
            }
        }

        public IEnumerator GetEnumerator()
        {
            return Store.Elements("Solution").Select(s => new SPSolution(s)).ToList().GetEnumerator();
        }
    }

    /// <summary>A solution of the store: Deploy, Retract and Upgrade queue a job (Jobs/Job Action Time) that
    /// stsadm -o execadmsvcjobs runs; DeployedWebApplications/WebApplication Url records where it is deployed.</summary>
    public partial class SPSolution
    {
        private readonly FarmRef solution;

        internal SPSolution(XElement element) { solution = new FarmRef(element); }

        internal XElement Element { get { return solution.E; } }

        public Guid Id { get { return new Guid(FarmStore.Attr(solution.E, "Id")); } }

        public string Name { get { return FarmStore.Attr(solution.E, "Name"); } }

        internal string FilePath { get { return Path.Combine(SPSolutionCollection.Folder, Name); } }

        public bool Deployed { get { return solution.E.Elements("DeployedWebApplications").Elements("WebApplication").Any(); } }

        public bool JobExists { get { return solution.E.Elements("Jobs").Elements("Job").Any(); } }

        public Collection<SPWebApplication> DeployedWebApplications
        {
            get
            {
                var applications = new Collection<SPWebApplication>();
                foreach (XElement deployed in solution.E.Elements("DeployedWebApplications").Elements("WebApplication"))
                {
                    XElement application = SPAddress.WebApplications.FirstOrDefault(w => FarmStore.Attr(w, "Url") == FarmStore.Attr(deployed, "Url"));
                    if (application != null)
                        applications.Add(new SPWebApplication(application));
                }
                return applications;
            }
        }

        /// <summary>
        /// globalInstallWDP is ignored in this stub, unlike SharePoint, where it decides whether
        /// Web Part package assemblies are installed into the global assembly cache.
        /// </summary>
        public void Deploy(DateTime globalInstallWDPTime, bool globalInstallWDP, Collection<SPWebApplication> webApplications, bool force)
        {
            AddJob("Deploy", globalInstallWDPTime, webApplications, new XAttribute("Force", force));
        }

        public void Retract(DateTime retractTime, Collection<SPWebApplication> webApplications)
        {
            AddJob("Retract", retractTime, webApplications);
        }

        /// <summary>Replaces the solution's WSP by the given one and queues its redeployment where it is deployed.</summary>
        public void Upgrade(string filename)
        {
            XElement manifest = ReadManifest(filename);
            if (new Guid(FarmStore.Attr(manifest, "SolutionId")) != Id)
                throw new SPException("The solution file " + filename + " holds another solution than " + Name + ".");
            File.Copy(filename, FilePath, true);
            AddJob("Upgrade", DateTime.Now, DeployedWebApplications);
        }

        private void AddJob(string action, DateTime time, IEnumerable<SPWebApplication> webApplications, params object[] more)
        {
            lock (FarmStore.Sync)
            {
                if (JobExists)
                    throw new SPException("A deployment or retraction is already under way for the solution \"" + Name + "\".");
                FarmStore.Child(solution.E, "Jobs").Add(new XElement("Job", new XAttribute("Action", action),
                    new XAttribute("Time", time.ToString("s", CultureInfo.InvariantCulture)), more,
                    webApplications.Select(w => new XElement("WebApplication", new XAttribute("Url", w.Url)))));
                FarmStore.Save();
            }
        }

        /// <summary>Runs the jobs that are due: a deployment copies the WSP's TEMPLATE files into the hive and its
        /// assemblies into the hive's GAC folder and records the web applications; a retraction removes them.</summary>
        internal void RunJobs(TextWriter output)
        {
            // Due jobs run only when RunJobs is called, as stsadm -o execadmsvcjobs does here,
            // unlike SharePoint, whose timer service also runs a deployment job by itself once its
            // time has come.
            foreach (XElement job in solution.E.Elements("Jobs").Elements("Job").ToList())
            {
                if (DateTime.Parse(FarmStore.Attr(job, "Time"), CultureInfo.InvariantCulture) > DateTime.Now)
                    continue;
                string action = FarmStore.Attr(job, "Action");
                List<string> urls = job.Elements("WebApplication").Select(w => FarmStore.Attr(w, "Url")).ToList();
                XElement deployed = FarmStore.Child(solution.E, "DeployedWebApplications");
                if (action == "Retract")
                {
                    deployed.Elements("WebApplication").Where(w => urls.Contains(FarmStore.Attr(w, "Url"))).Remove();
                    if (!deployed.Elements().Any())
                        CopyFiles(false);
                }
                else
                {
                    CopyFiles(true);
                    foreach (string url in urls.Where(u => !deployed.Elements("WebApplication").Any(w => FarmStore.Attr(w, "Url") == u)))
                        deployed.Add(new XElement("WebApplication", new XAttribute("Url", url)));
                }
                job.Remove();
                output.WriteLine(action + " of " + Name + " done.");
            }
        }

        /// <summary>Copies (or deletes) the files the manifest names: TemplateFiles below the hive's TEMPLATE folder,
        /// Assemblies into the hive's GAC folder, each FeatureManifest with the element files its Feature.xml names
        /// below TEMPLATE/FEATURES.</summary>
        private void CopyFiles(bool copy)
        {
            string folder = Extract(FilePath);
            try
            {
                XElement manifest = XElement.Load(Path.Combine(folder, "manifest.xml"));
                var files = new List<KeyValuePair<string, string>>();
                foreach (XElement file in manifest.Descendants().Where(e => e.Name.LocalName == "TemplateFile" || e.Name.LocalName == "Assembly" || e.Name.LocalName == "FeatureManifest"))
                {
                    string location = FarmStore.Attr(file, "Location").Replace('\\', '/');
                    // Every Assembly goes into the hive's GAC folder whatever its
                    // DeploymentTarget. SharePoint instead puts GlobalAssemblyCache assemblies
                    // into the .NET global assembly cache and WebApplication assemblies into each
                    // web application's bin folder.
                    if (file.Name.LocalName == "Assembly")
                        files.Add(new KeyValuePair<string, string>(location, Path.Combine(Utilities.SPUtility.GetGenericSetupPath("GAC"), Path.GetFileName(location))));
                    else if (file.Name.LocalName == "TemplateFile")
                        files.Add(new KeyValuePair<string, string>(location, Path.Combine(Utilities.SPUtility.GetGenericSetupPath("TEMPLATE"), location)));
                    else
                    {
                        string feature = Path.GetDirectoryName(location);
                        files.AddRange(XElement.Load(Path.Combine(folder, location)).Descendants().Where(e => e.Name.LocalName == "ElementManifest" || e.Name.LocalName == "ElementFile")
                            .Select(e => Path.Combine(feature, FarmStore.Attr(e, "Location").Replace('\\', '/'))).Concat(new[] { location })
                            .Select(f => new KeyValuePair<string, string>(f, Path.Combine(Utilities.SPUtility.GetGenericSetupPath("TEMPLATE/FEATURES"), f))));
                    }
                }
                foreach (KeyValuePair<string, string> file in files)
                {
                    string location = file.Key, target = file.Value;
                    if (copy)
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(target));
                        File.Copy(Path.Combine(folder, location), target, true);
                    }
                    else if (File.Exists(target))
                        File.Delete(target);
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        /// <summary>Extracts the WSP (a cabinet file) with cabextract into a new temporary folder.</summary>
        internal static string Extract(string wsp)
        {
            string folder = Path.Combine(Path.GetTempPath(), "wsp-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            var start = new ProcessStartInfo("cabextract", "-q -d \"" + folder + "\" \"" + wsp.Replace('\\', '/') + "\"")
            { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true };
            using (Process process = Process.Start(start))
            {
                process.StandardOutput.ReadToEnd();
                string error = process.StandardError.ReadToEnd();
                process.WaitForExit();
                if (process.ExitCode != 0)
                {
                    Directory.Delete(folder, true);
                    throw new SPException("The solution file " + wsp + " could not be read: " + error);
                }
            }
            return folder;
        }

        internal static XElement ReadManifest(string wsp)
        {
            string folder = Extract(wsp);
            try
            {
                return XElement.Load(Path.Combine(folder, "manifest.xml"));
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }
    }

    /// <summary>A web application: an element WebApplication Url Name of the farm file holding its site collections
    /// and its WebConfigModifications.</summary>
    public partial class SPWebApplication
    {
        private readonly FarmRef application;
        private Collection<SPWebConfigModification> modifications;

        internal SPWebApplication(XElement element) { application = new FarmRef(element); }

        internal XElement Element { get { return application.E; } }

        public static SPWebApplication Lookup(Uri requestUri)
        {
            XElement element = SPAddress.WebApplication(requestUri);
            if (element == null)
                throw new SPException("The Web application at " + requestUri + " could not be found.");
            return new SPWebApplication(element);
        }

        internal string Url { get { return FarmStore.Attr(application.E, "Url"); } }

        /// <summary>The Id attribute; a web application without one has an id derived from its URL.</summary>
        public Guid Id
        {
            get
            {
                string id = FarmStore.Attr(application.E, "Id");
                if (id != "")
                    return new Guid(id);
                // A web application without an Id attribute gets a Guid hashed from its lowercased
                // URL, so the same URL always gives the same id. In SharePoint every web
                // application has its own stored Guid.
                using (MD5 md5 = MD5.Create())
                    return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(Url.ToLowerInvariant())));
            }
        }

        public string Name { get { return FarmStore.Attr(application.E, "Name"); } }

        public SPSiteCollection Sites { get { return new SPSiteCollection(this); } }

        public Collection<SPWebConfigModification> WebConfigModifications
        {
            get { return modifications ?? (modifications = SPWebConfigModification.Read(application.E)); }
        }

        /// <summary>The folder of the web application's web.config.</summary>
        internal string PhysicalPath
        {
            get
            {
                string farmFolder = Path.GetDirectoryName(Path.GetFullPath(FarmStore.FilePath));
                string path = FarmStore.Attr(application.E, "Path");
                return path != "" ? Path.Combine(farmFolder, path) : Path.Combine(farmFolder, "VirtualDirectories", new Uri(Url).Port.ToString(CultureInfo.InvariantCulture));
            }
        }

        public void Update()
        {
            lock (FarmStore.Sync)
            {
                if (modifications != null)
                    SPWebConfigModification.Write(application.E, modifications);
                FarmStore.Save();
            }
        }
    }

    public partial class SPSiteCollection : IEnumerable
    {
        private readonly SPWebApplication application;

        internal SPSiteCollection(SPWebApplication application) { this.application = application; }

        private List<SPSite> Sites { get { return application.Element.Elements("Site").Select(s => new SPSite(s)).ToList(); } }

        public int Count { get { return Sites.Count; } }

        public IEnumerator GetEnumerator() { return Sites.GetEnumerator(); }
    }

    public partial class SPWebService : SPService
    {
        private Collection<SPWebConfigModification> modifications;

        private SPWebService() { }

        /// <summary>The service of the farm's content web applications.</summary>
        public static SPWebService ContentService { get { return new SPWebService(); } }

        public IEnumerable<SPWebApplication> WebApplications
        {
            get { return SPAddress.WebApplications.Select(w => new SPWebApplication(w)).ToList(); }
        }

        private static XElement Element { get { return FarmStore.Child(FarmStore.Root, "ContentService"); } }

        /// <summary>Modifications for every web application.</summary>
        public Collection<SPWebConfigModification> WebConfigModifications
        {
            get { return modifications ?? (modifications = SPWebConfigModification.Read(Element)); }
        }

        public void Update()
        {
            lock (FarmStore.Sync)
            {
                if (modifications != null)
                    SPWebConfigModification.Write(Element, modifications);
                FarmStore.Save();
            }
        }

        /// <summary>Writes the stored modifications (the service's and each web application's) into the web.config of
        /// every web application: first the nodes of modifications applied before and since removed are taken out,
        /// then each modification is ensured, in the order of its Sequence.</summary>
        public void ApplyWebConfigModifications()
        {
            lock (FarmStore.Sync)
            {
                List<SPWebConfigModification> shared = SPWebConfigModification.Read(Element).ToList();
                foreach (XElement element in SPAddress.WebApplications)
                {
                    var application = new SPWebApplication(element);
                    List<SPWebConfigModification> wanted = shared.Concat(application.WebConfigModifications).OrderBy(m => m.Sequence).ToList();
                    XElement appliedElement = FarmStore.Child(element, "AppliedWebConfigModifications");
                    List<SPWebConfigModification> applied = SPWebConfigModification.Read(appliedElement).ToList();
                    string file = Path.Combine(application.PhysicalPath, "web.config");
                    var config = new XmlDocument { PreserveWhitespace = true };
                    using (Stream seed = File.Exists(file) ? File.OpenRead(file) : typeof(SPWebService).Assembly.GetManifestResourceStream("web.config"))
                        config.Load(seed);
                    // Only removed EnsureChildNode modifications are taken out of web.config here;
                    // attributes that a removed EnsureAttribute had set stay in the file. Each
                    // web.config is also written at once in this loop, where SharePoint hands the
                    // work to a timer job.
                    foreach (SPWebConfigModification old in applied.Where(a => a.Type == SPWebConfigModification.SPWebConfigModificationType.EnsureChildNode && !wanted.Any(w => w.Path == a.Path && w.Name == a.Name)).Reverse())
                        foreach (XmlNode parent in config.SelectNodes(old.Path))
                            foreach (XmlNode node in parent.SelectNodes(old.Name).Cast<XmlNode>().ToList())
                                parent.RemoveChild(node);
                    foreach (SPWebConfigModification modification in wanted)
                        modification.ApplyTo(config);
                    Directory.CreateDirectory(application.PhysicalPath);
                    config.Save(file);
                    SPWebConfigModification.Write(appliedElement, wanted);
                }
                FarmStore.Save();
            }
        }
    }

    /// <summary>A change to web.config: Path is the XPath of the parent node, Name the XPath of the node below it,
    /// Value the node's XML (or the section's or attribute's value).</summary>
    public partial class SPWebConfigModification
    {
        public enum SPWebConfigModificationType { EnsureChildNode = 0, EnsureAttribute = 1, EnsureSection = 2 }

        public SPWebConfigModification() { }

        public SPWebConfigModification(string name, string xpath)
        {
            Name = name;
            Path = xpath;
        }

        public string Name { get; set; }

        public string Path { get; set; }

        public string Value { get; set; }

        public string Owner { get; set; }

        public uint Sequence { get; set; }

        public SPWebConfigModificationType Type { get; set; }

        internal void ApplyTo(XmlDocument config)
        {
            foreach (XmlNode parent in config.SelectNodes(Path))
            {
                switch (Type)
                {
                    case SPWebConfigModificationType.EnsureSection:
                        if (parent.SelectSingleNode(Value) == null)
                            parent.AppendChild(config.CreateElement(Value));
                        break;
                    case SPWebConfigModificationType.EnsureAttribute:
                        ((XmlElement)parent).SetAttribute(Name, Value);
                        break;
                    default:
                        if (parent.SelectSingleNode(Name) == null)
                        {
                            XmlDocumentFragment fragment = config.CreateDocumentFragment();
                            fragment.InnerXml = Value;
                            parent.AppendChild(fragment);
                        }
                        break;
                }
            }
        }

        internal static Collection<SPWebConfigModification> Read(XElement owner)
        {
            return new Collection<SPWebConfigModification>(owner.Elements("WebConfigModification").Select(m => new SPWebConfigModification(FarmStore.Attr(m, "Name"), FarmStore.Attr(m, "Path"))
            {
                Value = FarmStore.Attr(m, "Value"),
                Owner = FarmStore.Attr(m, "Owner"),
                Sequence = uint.Parse(FarmStore.Attr(m, "Sequence", "0"), CultureInfo.InvariantCulture),
                Type = (SPWebConfigModificationType)Enum.Parse(typeof(SPWebConfigModificationType), FarmStore.Attr(m, "Type", "EnsureChildNode")),
            }).ToList());
        }

        internal static void Write(XElement owner, IEnumerable<SPWebConfigModification> modifications)
        {
            owner.Elements("WebConfigModification").Remove();
            owner.Add(modifications.Select(m => new XElement("WebConfigModification", new XAttribute("Name", m.Name ?? ""), new XAttribute("Path", m.Path ?? ""),
                new XAttribute("Value", m.Value ?? ""), new XAttribute("Owner", m.Owner ?? ""), new XAttribute("Sequence", m.Sequence), new XAttribute("Type", m.Type))));
        }
    }
}
