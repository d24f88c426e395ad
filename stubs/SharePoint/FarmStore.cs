// Stand-in for SharePoint's configuration and content databases: the whole farm is one XML file,
// named by the environment variable SHAREPOINT_FARM (when unset, a file in the temp folder made from
// the seed farm.xml on first use). It is read on first use, read again when another process has
// written it, and written back by each Update/Add/Delete.
using System;
using System.Collections;
using System.Collections.Generic;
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

        /// <summary>The element standing where the given one stood, in the farm as now read; null when gone.
        /// Each step down is matched by the first key attribute the element has, else by its position.</summary>
        internal static XElement Resolve(XElement stale)
        {
            XElement root = Root;
            if (stale.Document == root.Document)
                return stale.Parent == null && stale != root ? null : stale;
            var path = new Stack<XElement>();
            XElement step = stale;
            for (; step.Parent != null; step = step.Parent)
                path.Push(step);
            if (step.Name != root.Name || step.Document == null)
                return null;
            XElement current = root;
            foreach (XElement wanted in path)
            {
                XAttribute key = KeyNames.Select(k => wanted.Attribute(k)).FirstOrDefault(a => a != null);
                if (key != null)
                    current = current.Elements(wanted.Name).FirstOrDefault(c => (string)c.Attribute(key.Name) == key.Value);
                else
                    current = current.Elements(wanted.Name).ElementAtOrDefault(wanted.ElementsBeforeSelf(wanted.Name).Count());
                if (current == null)
                    return null;
            }
            return current;
        }

        private static readonly string[] KeyNames = { "Id", "ID", "Field", "Name", "Key", "LoginName", "Url", "AccountName" };

        /// <summary>The next free number for the attribute over the given elements.</summary>
        internal static int NextNumber(IEnumerable<XElement> elements, string attribute)
        {
            return elements.Select(e => (int?)e.Attribute(attribute) ?? 0).DefaultIfEmpty(0).Max() + 1;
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

        /// <summary>Sets (or, for null, removes) one property of a bag, keys matched without case.</summary>
        internal static void SetProperty(XElement owner, string key, object value)
        {
            XElement properties = Child(owner, "Properties");
            XElement property = properties.Elements("Property").FirstOrDefault(p => string.Equals(Attr(p, "Key"), key, StringComparison.OrdinalIgnoreCase));
            if (value == null)
                property?.Remove();
            else if (property == null)
                properties.Add(new XElement("Property", new XAttribute("Key", key), new XAttribute("Value", value)));
            else
                property.SetAttributeValue("Value", value);
        }
    }
}
