/*
 * Keeps an ini file in memory as ordered sections of key/value pairs, filled by Load or
 * SetKeyValue and written out by Save. sectionNames holds the section order and sections holds
 * each section's pairs in the order they came. Only AddSection adds to either collection, so the
 * two stay in step. Load and SetKeyValue both go through FindKey, so a repeated key overwrites the
 * earlier value in place rather than adding a second line.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace modemControl
{
    /// <summary>
    /// An ini file: [Section] lines, each followed by its Key=Value lines. Section and key names
    /// are matched without regard to case, and Save writes them in the order they were added.
    /// </summary>
    public class IniFile
    {
        private List<string> sectionNames = new List<string>();
        /// <summary>
        /// Because lookup ignores case, a later "[DIAL]" after "[Dial]" adds no section, and Save
        /// writes the spelling seen first.
        /// </summary>
        private Dictionary<string, List<string[]>> sections = new Dictionary<string, List<string[]>>(StringComparer.OrdinalIgnoreCase);

        public void Load(string path)
        {
            // Clearing both first makes Load replace the whole content rather than merge into what
            // was there.
            sectionNames.Clear();
            sections.Clear();
            string section = null;
            using (StreamReader reader = new StreamReader(path))
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    line = line.Trim();
                    // Key lines count only after a section header; lines before it, blank lines
                    // and lines whose '=' is missing or first are dropped.
                    if (line.StartsWith("[") && line.EndsWith("]"))
                    {
                        section = line.Substring(1, line.Length - 2).Trim();
                        AddSection(section);
                    }
                    else if (section != null && line.IndexOf('=') > 0)
                    {
                        // Splits on the first '=', so "Phone=*99#=x" gives key "Phone" and value
                        // "*99#=x"; both sides are trimmed.
                        int index = line.IndexOf('=');
                        SetKeyValue(section, line.Substring(0, index).Trim(), line.Substring(index + 1).Trim());
                    }
                }
            }
        }

        public void Save(string path)
        {
            using (StreamWriter writer = new StreamWriter(path))
            {
                foreach (string section in sectionNames)
                {
                    writer.WriteLine("[" + section + "]");
                    // A section with no keys is still written, as a bare header line.
                    foreach (string[] entry in sections[section])
                    {
                        writer.WriteLine(entry[0] + "=" + entry[1]);
                    }
                }
            }
        }

        public void AddSection(string section)
        {
            if (!sections.ContainsKey(section))
            {
                sectionNames.Add(section);
                sections[section] = new List<string[]>();
            }
        }

        /// <summary>
        /// Sets the key, adding it (and its section) when missing.
        /// </summary>
        public void SetKeyValue(string section, string key, string value)
        {
            AddSection(section);
            // FindKey returns the stored array itself, so changing entry[1] updates the pair in
            // place and keeps its position in Save's output.
            string[] entry = FindKey(section, key);
            if (entry == null)
            {
                sections[section].Add(new string[] { key, value });
            }
            else
            {
                entry[1] = value;
            }
        }

        /// <summary>
        /// The key's value, or an empty string when the section or key is missing.
        /// </summary>
        public string GetKeyValue(string section, string key)
        {
            string[] entry = FindKey(section, key);
            return (entry == null ? string.Empty : entry[1]);
        }

        private string[] FindKey(string section, string key)
        {
            List<string[]> keys;
            if (sections.TryGetValue(section, out keys))
            {
                foreach (string[] entry in keys)
                {
                    if (string.Compare(entry[0], key, StringComparison.OrdinalIgnoreCase) == 0)
                    {
                        return entry;
                    }
                }
            }
            return null;
        }
    }
}
