/*
 * Holds an INI file in memory as a map from section name to an IniSection, which in turn maps each
 * key to its value. Load reads "[section]" lines and key=value lines into this map, and Save
 * writes the map back out in the same form. Both catch their own exceptions and report failure as
 * false.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace Welvoro.Comm.Utils {
    public class IniFile : Dictionary<string, IniSection> {
        private string _FileName;

        public string FileName {
            get {
                return _FileName;
            }
        }

        public IniFile(string file) {
            _FileName = file;
        }

        /// <summary>
        /// Strips the surrounding brackets, so "[Main]" becomes "Main", and returns the bare name
        /// for Load to use as the current section. A section name that already exists throws
        /// ArgumentException.
        /// </summary>
        public string Add(string line) {
            if (line.StartsWith("[")) //Just in case the section name is only passed in (not including the brackets)
                line = line.TrimStart('[');
            if (line.EndsWith("]")) //Just in case the section name is only passed in (not including the brackets)
                line = line.TrimEnd(']');

            Add(line, new IniSection());
            return line;
        }

        /// <summary>
        /// A missing file counts as success and loads nothing. Loaded sections are added to any
        /// already present. The load returns false when a key line comes before the first section,
        /// a section repeats, a line lacks "=", or reading fails; sections read before the failure
        /// stay loaded.
        /// </summary>
        public bool Load() {
            if (!Exists())
                return true;

            StreamReader myReader = null;

            try {
                myReader = new StreamReader(_FileName);

                string section = "";

                while (myReader.Peek() != -1) {
                    string line = myReader.ReadLine();

                    // Lines are not trimmed, so a header with surrounding spaces is treated as a
                    // key line.
                    if (line.StartsWith("[") && line.EndsWith("]"))
                        section = Add(line);
                    else if (section.Length != 0)
                        this[section].Add(line);
                    else
                        return false;
                }

                return true;
            }
            catch {
                return false;
            }
            finally {
                if (myReader != null)
                    myReader.Close();
            }
        }

        /// <summary>
        /// Deletes and rewrites the whole file, with values written verbatim and a blank line after
        /// each section.
        /// </summary>
        public bool Save() {
            try {
                if (File.Exists(_FileName))
                    File.Delete(_FileName);

                StreamWriter myWriter = new StreamWriter(_FileName);

                foreach (string sectionName in Keys) {

                    myWriter.WriteLine("[" + sectionName + "]");
                    foreach (string key in this[sectionName].Keys) {
                        myWriter.WriteLine(key + "=" + this[sectionName][key]);
                    }
                    myWriter.WriteLine();
                    myWriter.Flush();
                }
                myWriter.Close();
                return true;
            }
            catch {
                return false;
            }
        }

        public bool Exists() {
            if (File.Exists(_FileName))
                return true;

            return false;
        }

        public bool Delete() {
            try {
                File.Delete(_FileName);
                Clear();
                return true;
            }
            catch {
                return false;
            }
        }

        public bool Move(string path) {
            try {
                File.Move(_FileName, path);
                _FileName = path;
                return true;
            }
            catch {
                return false;
            }
        }

        /// <summary>
        /// Section names come back in the dictionary's enumeration order.
        /// </summary>
        public string[] GetSections() {
            var tmp = new string[Count];
            byte pos = 0;
            using (var enumerator = GetEnumerator()) {
                while (enumerator.MoveNext()) {
                    tmp[pos] = enumerator.Current.Key;
                    pos++;
                }
                return tmp;
            }
        }

        /// <summary>
        /// Uses a linear scan with ordinal string equality.
        /// </summary>
        public bool HasSection(string section) {
            foreach (var valuePair in this) {
                if (valuePair.Key == section)
                    return true;
            }

            return false;
        }
    }

    public class IniSection : Dictionary<string, string> {
        /// <summary>
        /// Empty lines are ignored. The line is split at the first "=", so "a=b=c" gives the key
        /// "a" and the value "b=c". No trimming is done, so "a = b" gives the key "a ". A repeated
        /// key throws ArgumentException.
        /// </summary>
        public void Add(string line) {
            if (line.Length == 0)
                return;

            var equalsCharPosition = line.IndexOf('=');

            if (equalsCharPosition == -1)
                throw new Exception("Keys must have an equal sign.");

            Add(line.Substring(0, equalsCharPosition), line.Substring(equalsCharPosition + 1, line.Length - equalsCharPosition - 1));
        }

        /// <summary>
        /// Rebuilds the stored key=value line; a missing key throws KeyNotFoundException.
        /// </summary>
        public string ToString(string key) {
            return key + "=" + this[key];
        }

        public string[] GetKeys() {
            var tmp = new string[Count];
            byte pos = 0;
            using (var enumerator = GetEnumerator()) {
                while (enumerator.MoveNext()) {
                    tmp[pos] = enumerator.Current.Key;
                    pos++;
                }
                return tmp;
            }
        }

        public bool HasKey(string key) {
            foreach (var valuePair in this) {
                if (valuePair.Key == key)
                    return true;
            }

            return false;
        }
    }
}
