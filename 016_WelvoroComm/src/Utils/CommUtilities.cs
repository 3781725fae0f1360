/*
 * Extension helpers for comm objects: building comma-separated event targets, raising a simple
 * command event, and rendering an HTML debugging summary of an object. FireSimpleEvent relies on
 * BuildTarget, which reads the stored target list from the current main application's data system.
 * GetFieldsSummary writes a heading and class information. For containers it then writes a sorted
 * field table; for other objects it writes a value block plus the recursive property tables from
 * printObjectProperties.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Text;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Collection of fuctions used through out the Welvoro.Comm namespace.
    /// </summary>
    [ExcludeFromCodeCoverage]
    public static class CommUtilities
    {
        /// <summary>
        /// Combines the object's GUID with the comma list stored under key, then removes duplicate
        /// entries.
        /// </summary>
        public static string BuildTarget(this IGuidComm obj, string key, ICommContext context)
        {
            string tempTarget = obj.GUID;
            string targetString = context.CurrentMainApplication.GetDataSystem(context).GetDataItems(key, context);
            if (!string.IsNullOrEmpty(targetString))
            {
                // The GUID is looked for as a plain substring of the stored list. GUID "g1" with
                // stored "a,b" gives "g1,a,b", while stored "a,g1" is kept as "a,g1". An empty
                // stored list leaves just the GUID.
                if (targetString.IndexOf(tempTarget) == -1)
                {
                    tempTarget = tempTarget + "," + targetString;
                }
                else if (!string.IsNullOrEmpty(targetString))
                {
                    tempTarget = targetString;
                }
            }
            // Splitting, applying Distinct and rejoining drops entries that appear more than once.
            return StringUtilities.JoinByComma(new List<string>(StringUtilities.SplitByComma(tempTarget).Distinct()));
        }

        public static void FireSimpleEvent(this IGuidComm obj, string nameId, string value, CommandMode mode, IBasicCommandHandler handler, ICommContext context)
        {
            Dictionary<string, object> paramsList = new Dictionary<string, object>();
            // The payload carries the value under the single key "Id". nameId serves both as the
            // command name and as the data key for the target lookup.
            paramsList["Id"] = value;
            var target = obj.BuildTarget(nameId, context);
            var arg = new CommandEventArgs(nameId, target, context, paramsList, "", mode);
            // The object itself is passed to the handler as the sender.
            handler.RaiseEvent(obj, arg);
        }

        public static string GetFieldsSummary(this ICommBase obj, ICommContext context)
        {
            StringBuilder builder = new StringBuilder();
            builder.AppendLine("<html>");
            builder.AppendLine("<head>");
            builder.AppendLine("</head>");

            builder.AppendLine("<body>");

            // A null object yields only the empty html and body skeleton.
            if (obj!=null)
            {
                if (obj is IContainerComm)
                {
                    builder.AppendLine("<h3>Container: " + ((IContainerComm)obj).Path + " [" + obj.Type + "]</h3>");
                }
                else if (obj is IAtomComm)
                {
                    builder.AppendLine("<h3>Atom: " + obj.Name + " [" + obj.Type + "]</h3>");
                }
                else
                {
                    builder.AppendLine("<h3>Object: " + obj.Name + " [" + obj.Type + "]</h3>");
                }

                //////////////////////////////////
                // Object Data Properties
                Type t = obj.GetType();

                List<string> interfaces = new List<string>();
                Type[] inTypes = t.GetInterfaces();
                foreach (Type inter in inTypes)
                {
                    // Interface names ending in "`1" are generic interfaces with one type
                    // parameter, and they are left out of the list.
                    if (!inter.Name.EndsWith("`1"))
                    {
                        interfaces.Add(inter.Name);
                    }
                }

                List<string> typeinheritance = new List<string>();
                // Walks base types up to, but not including, the one named Object, so a class B
                // deriving from A prints "B : A".
                while (t != null && t.Name != "Object")
                {
                    typeinheritance.Add(t.Name);
                    t = t.BaseType;
                }
                builder.AppendLine(String.Format("<tt>Class Inheritance: <b>{0}</b></tt><br/>", StringUtilities.JoinByString(typeinheritance, " : ")));
                builder.AppendLine(String.Format("<tt>Class Interfaces: <b>{0}</b></tt><br/>", StringUtilities.JoinByString(interfaces, ", ")));
            }


            //////////////////////////////////
            // Object Data Properties
            if (obj is IContainerComm)
            {
                builder.AppendLine(String.Format("<tt>Number of Children: <b>{0}</b></tt><br/>", ((IContainerComm)obj).Count));

                if (obj is IGuidComm)
                {
                    builder.AppendLine("<tt>GUID: <b>" + ((IGuidComm)obj).GUID + "</b></tt><hr/>");
                }

                if (obj is IVersionedComm)
                {
                    if (((IVersionedComm)obj).HasVersion)
                    {
                        builder.AppendLine("<tt>Version: <b>" + ((IVersionedComm)obj).Version.ToString() + "</b></tt><hr/>");
                    }
                    else
                    {
                        builder.AppendLine(String.Format("<tt>Version: <b>{0}</b></tt><hr/>", "Not Versioned"));
                    }
                }
                builder.AppendLine("<table border=1><tr><th>Field Name</th><th>Value</th><th>Display Value</th><th>Field Type</th><th>Quantity</th><th>Proper Name</th></tr>");
                // A field name seen twice overwrites its dictionary entry but stays twice in keys,
                // so its row is printed twice with the last packet's data.
                Dictionary<string, FieldInfoPacket> props = new Dictionary<string, FieldInfoPacket>();
                List<string> keys = new List<string>();
                foreach (FieldInfoPacket field in ((IContainerComm)obj).GetAllFieldsAndType())
                {
                    keys.Add(field.FieldName);
                    props[field.FieldName] = field;
                }
                keys.Sort();

                foreach (string propKey in keys)
                {
                    FieldInfoPacket pr = props[propKey];
                    // Values are trimmed, and empty ones become a non-breaking space so the table
                    // cell still renders.
                    string val = String.IsNullOrEmpty(pr.ValueAsString) ? String.Empty : pr.ValueAsString.Trim();
                    if (string.IsNullOrEmpty(val))
                    {
                        val = val != null ? "&nbsp;" : "<font color=\"#00FF00\">null</font>";
                    }
                    else if (val.Length > 1000)
                    {
                        // Values over 1000 characters are cut to their first 1000, with spaces
                        // made non-breaking, and then marked with a bold ellipsis.
                        val = val.Substring(0, 1000).Replace(" ","&nbsp;") + " <b>...</b> ";
                    }
                    string dispVal = "";
                    string quan = "";
                    if (obj is IContainerComm && ((IContainerComm)obj).IsPropertyAnAtom(propKey, context))
                    {
                        IAtomComm atom = ((IContainerComm)obj).GetPropertyAtom(propKey, context);
                        if (atom != null)
                        {
                            dispVal = String.Format("<font color=\"#0000FF\">{0}</font>", atom.DisplayValue.Replace(" ", "&nbsp;"));
                        }

                        // Quantity is filled in only for double atoms that carry a non-empty
                        // quantity.
                        if (atom is DoubleComm && !String.IsNullOrEmpty(((DoubleComm)atom).Quantity))
                        {
                            quan = ((DoubleComm)atom).Quantity;
                        }

                    }
                    // The placeholders {4} and {3} are swapped against argument order, so
                    // FieldType lands under the Field Type header and the quantity under Quantity.
                    builder.AppendLine(String.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{4}</td><td>{3}</td><td>{5}</td></tr>", pr.FieldName.Replace(" ", "&nbsp;"), val, dispVal, quan, pr.FieldType, pr.ProperNameShort));
                }
                builder.AppendLine("</table>");
            }
            else if (obj != null)
            {
                if (obj is IAtomComm)
                {
                    string result = ((IAtomComm)obj).ValueAsString();
                    string saveVal = string.Empty;

                    if (!string.IsNullOrEmpty(result))
                    {
                        // Newlines become line breaks and spaces become non-breaking, so the value
                        // keeps its layout in HTML.
                        saveVal = result.Replace("\n", "<br/>").Replace(" ", "&nbsp;");
                    }

                    // A value that is empty or only whitespace renders as a single non-breaking
                    // space.
                    if (saveVal.Trim().Length == 0)
                    {
                        saveVal = "&nbsp;";
                    }
                    builder.AppendLine("<hr/><u>Value:</u><br/><tt>" + saveVal + "</tt><hr/>");
                }
                else
                {
                    builder.AppendLine("<tt>Selected object <b>(" + obj.ToString() + ")</b> is unknown.</tt>");
                }

                // Non-container objects also get the generic name and value table.
                printObjectProperties(obj, builder);
            }

            builder.AppendLine("</body>");
            builder.AppendLine("</html>");

            return builder.ToString();
        }

        /// <summary>
        /// Renders a sorted name and value table from GetNamesAndValues. For a container it then
        /// recurses into atom or atom-list children, printing each atom's value and property table,
        /// and for atom lists every raw atom's table as well.
        /// </summary>
        private static void printObjectProperties(ICommBase obj, StringBuilder builder)
        {
            builder.AppendLine("<table border=1><tr><th>Field Name</th><th>Field Value</th></tr>");
            Dictionary<string, object> props = new Dictionary<string, object>();
            List<string> keys = new List<string>();
            foreach (CBPair<string, object> nameAndValue in obj.GetNamesAndValues())
            {
                keys.Add(nameAndValue.First);
                props[nameAndValue.First] = nameAndValue.Second;
            }
            keys.Sort();

            foreach (string propKey in keys)
            {
                // Null values render as a non-breaking space. Long values are cut at 1000
                // characters, but unlike in the field table their spaces are left as they are.
                string val = props[propKey] == null ? string.Empty : props[propKey].ToString().Trim();
                if (val.Length == 0)
                {
                    val = "&nbsp;";
                }
                else if (val.Length > 1000)
                {
                    val = val.Substring(0, 1000) + " <b>...</b> ";
                }
                builder.AppendLine(string.Format("<tr><td>{0}</td><td>{1}</td></tr>", propKey.Replace(" ", "&nbsp;"),val));
            }
            builder.AppendLine("</table>");

            // Print the value of the atoms if they exist.

            if (obj is IContainerComm)
            {
                // Only the children returned by GetCommChildren with false are visited, and
                // children of other kinds are skipped.
                foreach (ICommBase item in ((IContainerComm)obj).GetCommChildren<ICommBase>(false))
                {
                    if (item is IAtomComm || item is IAtomList)
                    {
                        if (item is IAtomComm)
                        {
                            string result = ((IAtomComm)item).ValueAsString();
                            if (result == null)
                            {
                                result = string.Empty;
                            }
                            builder.AppendLine(string.Format("<hr/><u>Value:</u><br/><tt>{0}</tt><hr/>", result.Replace("\n", "<br/>").Replace(" ", "&nbsp;")));
                        }

                        builder.AppendLine("<hr/>");
                        printObjectProperties(item, builder);

                        if (item is IAtomList)
                        {
                            foreach (IAtomComm atom in ((IAtomList)item).RawAtoms)
                            {
                                printObjectProperties(atom, builder);
                            }
                        }
                    }
                }
            }
        }
    }
}
