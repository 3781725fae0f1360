/*
 * Renders an IMessageComm as a small HTML page, with the name as title and heading and a table of
 * the message fields.
 */
using System;
using System.Net;
using System.Text;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.ViewSpecs {
    public static class MessageHtml {

        /// <summary>
        /// The template is notified twice: once with the raw built page, then again with its
        /// PostProcess result. That result is what gets returned.
        /// </summary>
        public static string Render(TemplateComm template, IMessageComm msg, ICommContext context){
            string preProcessed = Build(msg);
            template.NotifyGroupOfCompletion(preProcessed, context);
            string ret = template.PostProcess(preProcessed, context);
            template.NotifyGroupOfCompletion(ret, context);
            return ret;
        }

        /// <summary>
        /// The first table row holds key, priority and event date, with priority formatted in the
        /// invariant culture. Message, description, originator and debug info follow, each in a row
        /// spanning all three columns.
        /// </summary>
        public static string Build(IMessageComm msg){
            var sb = new StringBuilder();
            print(sb, Head);
            printText(sb, msg.Name);
            print(sb, Style);
            printText(sb, msg.Name);
            print(sb, TableHead);
            print(sb, "<tr><td>");
            printText(sb, msg.Key.ToString());
            print(sb, Cell);
            printText(sb, msg.Priority.ToString(System.Globalization.CultureInfo.InvariantCulture));
            print(sb, Cell);
            printText(sb, msg.EventDate);
            print(sb, WideRow);
            printText(sb, msg.Message);
            print(sb, WideRow);
            // A null optional field leaves its wide cell empty, whereas a null Name, Message or
            // date is printed as "None" by print.
            if (msg.Description != null){
                printText(sb, msg.Description);
            }
            print(sb, WideRow);
            if (msg.OriginatorInfo != null){
                printText(sb, msg.OriginatorInfo);
            }
            print(sb, WideRow);
            if (msg.DebugInfo != null){
                printText(sb, msg.DebugInfo);
            }
            print(sb, "</td></tr>");
            print(sb, Tail);
            // Each piece is appended followed by "\n". The final Replace turns every "\n" into
            // "\r\n", including line breaks inside the message text.
            return sb.Replace("\n", "\r\n").ToString();
        }

        private static void print(StringBuilder sb, string value){
            sb.Append(value ?? "None").Append('\n');
        }

        /// <summary>
        /// HTML-encodes the value so message text such as "&lt;b&gt;" shows literally; null passes
        /// through and prints as "None".
        /// </summary>
        private static void printText(StringBuilder sb, string value){
            print(sb, value == null ? null : WebUtility.HtmlEncode(value));
        }

        private const string Head = "\n<html>\n<head>\n<title>";
        private const string Style = "</title>\n</head>\n<body>\n<style type=\"text/css\">\n" +
            "table.tableizer-table {border: 1px solid #CCC; font-family: Arial, Helvetica, sans-serif; font-size: 12px;} .tableizer-table td {padding: 4px; margin: 3px; border: 1px solid #ccc;}\n" +
            ".tableizer-firstrow td {background-color: #104E8B; color: #FFF; font-weight: bold;}\n" +
            "</style>\n<p>";
        private const string TableHead = "</p>\n<table class=\"tableizer-table\">\n<tr class=\"tableizer-firstrow\">\n<td>Type</td>\n<td>Priority</td>\n<td>Incident Date</td>\n</tr>\n";
        private const string Cell = "</td><td>";
        /// <summary>
        /// Closes the current row and opens a new one with a single cell spanning the table's three
        /// columns.
        /// </summary>
        private const string WideRow = "</td></tr><tr><td colspan=3>";
        private const string Tail = "\n</table>\n</body>\n</html>\n";
    }
}
