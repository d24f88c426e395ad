/*
 * Converts an XML string into a JSON string by walking the parsed tree recursively from the root.
 * XmlStringToJSON puts the root's value under the root's qualified name. GetValue decides for each
 * element between plain text and an object, and GetName supplies the "prefix:local" keys for
 * elements.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.Web.Script.Serialization;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Turns an XML document into JSON: an element with neither attributes nor child elements
    /// becomes its text; otherwise an object whose attributes are "@name" members, whose child
    /// elements are members by name (an array when the name repeats) and whose own text is "#text".
    /// </summary>
    public static class JsonToXMLHelper
    {
        public static string XmlStringToJSON(string xml)
        {
            XDocument xDoc = XDocument.Parse(xml);
            Dictionary<string, object> res = new Dictionary<string, object>();
            res.Add(GetName(xDoc.Root), GetValue(xDoc.Root));

            JavaScriptSerializer serializer = new JavaScriptSerializer();
            // Raising the limit above the serializer's default lets large documents serialize
            // instead of throwing.
            serializer.MaxJsonLength = int.MaxValue;
            return serializer.Serialize(res);
        }

        private static string GetName(XElement element)
        {
            string prefix = element.GetPrefixOfNamespace(element.Name.Namespace);
            if (string.IsNullOrEmpty(prefix))
            {
                return element.Name.LocalName;
            }
            return prefix + ":" + element.Name.LocalName;
        }

        private static object GetValue(XElement element)
        {
            if (!element.HasAttributes && !element.HasElements)
            {
                // A self-closing <a/> gives null, while <a></a> is not IsEmpty and gives "".
                return element.IsEmpty ? null : element.Value;
            }

            Dictionary<string, object> res = new Dictionary<string, object>();
            foreach (XAttribute attribute in element.Attributes())
            {
                string name = attribute.Name.LocalName;
                if (attribute.IsNamespaceDeclaration)
                {
                    // A default declaration xmlns="..." is in no namespace and keeps the key
                    // "xmlns"; xmlns:p has local name p and becomes "xmlns:p".
                    name = attribute.Name.Namespace == XNamespace.None ? "xmlns" : "xmlns:" + name;
                }
                else if (attribute.Name.Namespace != XNamespace.None)
                {
                    name = element.GetPrefixOfNamespace(attribute.Name.Namespace) + ":" + name;
                }
                res["@" + name] = attribute.Value;
            }

            // GroupBy keeps first-appearance order, so <b>2</b><b>3</b> gives "b": ["2","3"] while
            // a lone <c>4</c> gives "c": "4".
            foreach (var group in element.Elements().GroupBy(e => GetName(e)))
            {
                if (group.Count() == 1)
                {
                    res[group.Key] = GetValue(group.First());
                }
                else
                {
                    res[group.Key] = group.Select(e => GetValue(e)).ToList();
                }
            }

            // Only direct text nodes count, CDATA included since it is an XText. Whitespace-only
            // text between children is dropped, but text that is kept is not trimmed.
            string text = string.Concat(element.Nodes().OfType<XText>().Select(t => t.Value));
            if (text.Trim().Length > 0)
            {
                res["#text"] = text;
            }
            return res;
        }
    }
}
