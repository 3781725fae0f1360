using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// The words of a language for highlighting, read from the syntax file of that name
    /// (name, or name.xml, beside the program):
    /// &lt;Syntax&gt;&lt;Keyword&gt;if&lt;/Keyword&gt;&lt;Function&gt;len&lt;/Function&gt;
    /// &lt;Special Name="CommentStart"&gt;/*&lt;/Special&gt;...&lt;/Syntax&gt;. A missing file gives no words.
    /// </summary>
    public class SyntaxReader
    {
        private readonly HashSet<string> m_keywords = new HashSet<string>(StringComparer.Ordinal);
        private readonly HashSet<string> m_functions = new HashSet<string>(StringComparer.Ordinal);
        private readonly Dictionary<string, string> m_specials = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public SyntaxReader(string name)
        {
            string path = find(name);
            if (path == null)
                return;
            XmlDocument doc = new XmlDocument();
            doc.Load(path);
            foreach (XmlElement e in doc.GetElementsByTagName("Keyword"))
                m_keywords.Add(e.InnerText.Trim());
            foreach (XmlElement e in doc.GetElementsByTagName("Function"))
                m_functions.Add(e.InnerText.Trim());
            foreach (XmlElement e in doc.GetElementsByTagName("Special"))
                m_specials[e.GetAttribute("Name")] = e.InnerText.Trim();
        }

        private static string find(string name)
        {
            if (string.IsNullOrEmpty(name))
                return null;
            foreach (string candidate in new[] { name, name + ".xml" })
            {
                if (File.Exists(candidate))
                    return candidate;
                string beside = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, candidate);
                if (File.Exists(beside))
                    return beside;
            }
            return null;
        }

        public bool IsKeyword(string word)
        {
            return m_keywords.Contains(word);
        }

        public bool IsFunction(string word)
        {
            return m_functions.Contains(word);
        }

        /// <summary>True when the word is one of the special markers.</summary>
        public bool IsSpecial(string word)
        {
            return m_specials.ContainsValue(word);
        }

        /// <summary>The marker of the given name (e.g. CommentStart), or an empty string.</summary>
        public string GetSpecial(string name)
        {
            string value;
            return m_specials.TryGetValue(name, out value) ? value : string.Empty;
        }
    }
}
