// Stand-in for Microsoft.XmlDiffPatch (XmlDiff and XmlDiffOptions), which no registry serves.
// Only the members the parts call. Compare really compares two XML trees node by node (in order)
// and writes a diffgram in the xmldiff namespace: xd:node descends into a matching element,
// xd:change holds the new text or attribute values, xd:add holds content that only the second
// tree has and xd:remove marks content that only the first tree has.
using System;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.XmlDiffPatch
{
    public enum XmlDiffOptions
    {
        None = 0
    }

    public class XmlDiff
    {
        public const string NamespaceUri = "http://schemas.microsoft.com/xmltools/2002/xmldiff";
        private static readonly XNamespace Xd = NamespaceUri;

        /// <summary>With XmlDiffOptions.None every node counts: comments, whitespace and order.</summary>
        public XmlDiff(XmlDiffOptions options) { }

        /// <summary>True when both documents are equal; otherwise the diffgram goes to diffgramWriter.</summary>
        public bool Compare(XmlReader sourceReader, XmlReader changedReader, XmlWriter diffgramWriter)
        {
            var source = XElement.Load(sourceReader, LoadOptions.PreserveWhitespace);
            var changed = XElement.Load(changedReader, LoadOptions.PreserveWhitespace);
            var root = new XElement(Xd + "xmldiff", new XAttribute(XNamespace.Xmlns + "xd", NamespaceUri));
            bool equal;
            if (source.Name != changed.Name)
            {
                root.Add(new XElement(Xd + "remove", new XAttribute("match", "1")));
                root.Add(new XElement(Xd + "add", new XElement(changed)));
                equal = false;
            }
            else
            {
                var node = new XElement(Xd + "node", new XAttribute("match", "1"));
                equal = CompareElements(source, changed, node);
                if (!equal) root.Add(node);
            }
            if (!equal && diffgramWriter != null) root.WriteTo(diffgramWriter);
            return equal;
        }

        private bool CompareElements(XElement a, XElement b, XElement diff)
        {
            bool equal = true;
            foreach (var attr in b.Attributes().Where(x => !x.IsNamespaceDeclaration))
            {
                var old = a.Attribute(attr.Name);
                if (old == null || old.Value != attr.Value)
                {
                    diff.Add(new XElement(Xd + "change", new XAttribute("match", "@" + attr.Name.LocalName), attr.Value));
                    equal = false;
                }
            }
            foreach (var attr in a.Attributes().Where(x => !x.IsNamespaceDeclaration && b.Attribute(x.Name) == null))
            {
                diff.Add(new XElement(Xd + "remove", new XAttribute("match", "@" + attr.Name.LocalName)));
                equal = false;
            }

            var first = a.Nodes().ToList();
            var second = b.Nodes().ToList();
            int common = Math.Min(first.Count, second.Count);
            for (int i = 0; i < common; i++)
            {
                string match = (i + 1).ToString();
                XNode x = first[i], y = second[i];
                if (x is XElement ex && y is XElement ey && ex.Name == ey.Name)
                {
                    var node = new XElement(Xd + "node", new XAttribute("match", match));
                    if (!CompareElements(ex, ey, node)) { diff.Add(node); equal = false; }
                }
                else if (x.NodeType == y.NodeType && !(x is XElement))
                {
                    if (!XNode.DeepEquals(x, y))
                    {
                        diff.Add(new XElement(Xd + "change", new XAttribute("match", match), TextOf(y)));
                        equal = false;
                    }
                }
                else
                {
                    diff.Add(new XElement(Xd + "remove", new XAttribute("match", match)));
                    diff.Add(new XElement(Xd + "add", Copy(y)));
                    equal = false;
                }
            }
            for (int i = common; i < first.Count; i++)
            {
                diff.Add(new XElement(Xd + "remove", new XAttribute("match", (i + 1).ToString())));
                equal = false;
            }
            for (int i = common; i < second.Count; i++)
            {
                diff.Add(new XElement(Xd + "add", Copy(second[i])));
                equal = false;
            }
            return equal;
        }

        private static string TextOf(XNode node)
        {
            if (node is XText t) return t.Value;
            if (node is XComment c) return c.Value;
            return node.ToString();
        }

        private static object Copy(XNode node)
        {
            if (node is XElement e) return new XElement(e);
            if (node is XText t) return t.Value;
            return node.ToString();
        }
    }
}
