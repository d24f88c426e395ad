// Stand-in for SharePoint's configuration and content databases: the whole farm is one XML file,
// named by the environment variable SHAREPOINT_FARM (when unset, a file in the temp folder made from
// the seed farm.xml on first use). It is read on first use, read again when another process has
// written it, and written back by each Update/Add/Delete.
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    internal static class FarmStore
    {
        internal static readonly object Sync = new object();
        private static XDocument document;
        private static string loadedPath;
        private static DateTime loadedStamp;

        internal static string FilePath
        {
            get
            {
                string path = Environment.GetEnvironmentVariable("SHAREPOINT_FARM");
                if (string.IsNullOrEmpty(path))
                    path = Path.Combine(Path.GetTempPath(), "sharepoint-farm.xml");
                return path;
            }
        }

        /// <summary>The farm element, read again when the file changed since it was read.</summary>
        internal static XElement Root
        {
            get
            {
                lock (Sync)
                {
                    string path = FilePath;
                    if (!File.Exists(path))
                    {
                        using (Stream seed = typeof(FarmStore).Assembly.GetManifestResourceStream("farm.xml"))
                            XDocument.Load(seed).Save(path);
                    }
                    DateTime stamp = File.GetLastWriteTimeUtc(path);
                    if (document == null || loadedPath != path || stamp != loadedStamp)
                    {
                        document = ReadWithRetry(path);
                        loadedPath = path;
                        loadedStamp = stamp;
                    }
                    return document.Root;
                }
            }
        }

        private static XDocument ReadWithRetry(string path)
        {
            for (int attempt = 0; ; attempt++)
            {
                try
                {
                    using (var stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read))
                        return XDocument.Load(stream);
                }
                catch (IOException) when (attempt < 50) { Thread.Sleep(20); }
            }
        }

        /// <summary>Writes the farm back to its file.</summary>
        internal static void Save()
        {
            lock (Sync)
            {
                if (document == null)
                    return;
                string path = loadedPath;
                string temporary = path + "." + Guid.NewGuid().ToString("N") + ".tmp";
                document.Save(temporary);
                File.Copy(temporary, path, true);
                File.Delete(temporary);
                loadedStamp = File.GetLastWriteTimeUtc(path);
            }
        }

        /// <summary>The child element of that name, made when it is missing.</summary>
        internal static XElement Child(XElement parent, string name)
        {
            XElement child = parent.Element(name);
            if (child == null)
            {
                child = new XElement(name);
                parent.Add(child);
            }
            return child;
        }

        internal static string Attr(XElement element, string name, string fallback = "")
        {
            XAttribute attribute = element.Attribute(name);
            return attribute == null ? fallback : attribute.Value;
        }

        /// <summary>A property bag (Properties/Property Key Value) read into a Hashtable.</summary>
        internal static Hashtable ReadProperties(XElement owner)
        {
            var bag = new Hashtable(StringComparer.OrdinalIgnoreCase);
            XElement properties = owner.Element("Properties");
            if (properties != null)
                foreach (XElement property in properties.Elements("Property"))
                    bag[Attr(property, "Key")] = Attr(property, "Value");
            return bag;
        }

        internal static void WriteProperties(XElement owner, IDictionary bag)
        {
            XElement properties = Child(owner, "Properties");
            properties.RemoveNodes();
            foreach (DictionaryEntry entry in bag)
                if (entry.Value != null)
                    properties.Add(new XElement("Property", new XAttribute("Key", entry.Key), new XAttribute("Value", entry.Value)));
        }
    }
}
