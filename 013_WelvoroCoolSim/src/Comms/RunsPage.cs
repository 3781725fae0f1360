/*
 * Builds a self-contained HTML index page for a batch of parameter-variation runs. Each RunReading
 * becomes one table row through JobProgress.RunRow, which supplies the name, state, summary line
 * and whether a report is ready. Ready runs link to Folder(run) plus ReportPage as a relative
 * path, so the page must sit beside the result sub-folders. The heading shows a count of ready
 * reports, and the styling is embedded so no extra files are needed.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Welvoro.CoolSim.Forms.Views;

namespace Welvoro.CoolSim.Comms
{
	/// <summary>
	/// The index page of a parameter variation, linking to the report of every run. The state of each run is
	/// the one <see cref="JobProgress"/> reports.
	/// </summary>
	public static class RunsPage
	{
		/// <summary>
		/// File name of the report inside each run's Folder; Write joins the two into each row's
		/// link.
		/// </summary>
		public const string ReportPage = "data_center_report.html";

		/// <summary>The sub-folder a run keeps its report in.</summary>
		public static string Folder(int run)
		{
			// Invariant culture keeps the digits plain on any machine locale, so run 3 always
			// gives "result3".
			return "result" + run.ToString(CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Escapes text for element content and double-quoted attributes, and turns null into an
		/// empty string. The &amp; is replaced first so the entities added by later replacements
		/// are not escaped again.
		/// </summary>
		private static string html(string text)
		{
			return (text ?? string.Empty)
				.Replace("&", "&amp;")
				.Replace("<", "&lt;")
				.Replace(">", "&gt;")
				.Replace("\"", "&quot;");
		}

		/// <summary>
		/// The index page, titled with the title the batch was submitted with.
		/// </summary>
		public static string Write(string title, IList<RunReading> runs)
		{
			// Trimmed and escaped once, then used in both the <title> and the <h1>.
			var name = html((title ?? string.Empty).Trim());
			var done = 0;
			var rows = new StringBuilder();
			foreach (var reading in runs)
			{
				var row = JobProgress.RunRow(reading);
				// Failed rows get the "failed" class and stopped rows the "stopped" class,
				// coloured red and amber by STYLE. Any other state gets no class.
				var abandoned = row.State == StageState.Failed
					? " class=\"failed\""
					: row.State == StageState.Stopped ? " class=\"stopped\"" : string.Empty;
				// Only ready runs get a link, so a row never points at a report that is not there
				// yet.
				var report = row.Ready
					? "<a href=\"" + Folder(reading.Run) + "/" + ReportPage + "\">Open report</a>"
					: "<span class=\"none\">No report</span>";
				if (row.Ready) done++;
				// Name and Line are escaped, but the report cell is not, because it holds only
				// fixed markup and the digits from Folder.
				rows.Append("<tr><td>").Append(html(row.Name)).Append("</td><td")
					.Append(abandoned).Append('>').Append(html(row.Line))
					.Append("</td><td>").Append(report).Append("</td></tr>\n");
			}

			// With 5 runs and 3 ready this gives "5 runs · 3 of 5 reports ready", and with all 5
			// ready it gives "every report ready". An empty list gives 0 equal to 0, so "0 runs ·
			// every report ready".
			var progress = runs.Count + " runs · " +
				(done == runs.Count ? "every report ready" : done + " of " + runs.Count + " reports ready");

			return "<!DOCTYPE html>\n" +
				"<html lang=\"en\"><head><meta charset=\"utf-8\">" +
				"<meta name=\"viewport\" content=\"width=device-width, initial-scale=1\">" +
				"<title>" + name + " · Parameter Variation</title>" +
				"<style>" + STYLE + "</style></head><body><main>\n" +
				"<h1>" + name + "</h1>\n" +
				"<p>Parameter Variation · " + progress + "</p>\n" +
				"<table><thead><tr><th>Run</th><th>Result</th><th>Report</th></tr></thead><tbody>\n" +
				rows + "</tbody></table>\n" +
				"</main></body></html>\n";
		}

		/// <summary>
		/// Colours are CSS custom properties, and the failed, stopped and none classes that Write
		/// emits pick them up.
		/// </summary>
		private const string STYLE =
			":root{--ground:#f5f5f5;--surface:#fff;--ink:#1a1a1a;--ink-2:#666;--border:#ccc;" +
			"--accent:#1565c0;--danger:#c62828;--warning:#8a5300}" +
			"body{margin:0;background:var(--ground);color:var(--ink);font:15px/1.5 Inter,\"Segoe UI\",system-ui,sans-serif;font-variant-numeric:tabular-nums}" +
			"main{max-width:760px;margin:0 auto;padding:32px 16px}" +
			"h1{font-size:22px;font-weight:600;margin:0 0 4px}" +
			"p{color:var(--ink-2);margin:0 0 24px}" +
			"table{width:100%;border-collapse:collapse;background:var(--surface);border:1px solid var(--border)}" +
			"th,td{text-align:left;padding:12px 16px;border-top:1px solid var(--border);vertical-align:top}" +
			"th{font-size:13px;font-weight:600;color:var(--ink-2);border-top:0}" +
			"a{color:var(--accent)}.failed{color:var(--danger)}.stopped{color:var(--warning)}.none{color:var(--ink-2)}";
	}
}
