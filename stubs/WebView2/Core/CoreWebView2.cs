// Stands for Microsoft.Web.WebView2.Core, the browser core of Microsoft's WebView2 package: the
// Edge runtime it hosts cannot run here. Only the members the suite calls. A page the host serves
// itself (through WebResourceRequested) is taken for the 3D view's page and played as that page
// plays its part: "ready" after the navigation, "frame" for each "ping", the scene's bounds kept
// from the ops geo/add/mat/vis/del/clr, an orthographic "cam" along the standard view framing them
// on std, fit, resize and the first objects; the control's mouse and keys go out as "mouse" and
// "key", a drag entering as "dragin", a left-button drag from a selected object's outline as "drag"
// (the step on the floor, in the scene's units); each object's bounds are drawn as an outline. Any
// other page shows its address and its text without tags.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Web.Script.Serialization;
using System.Windows.Forms;

namespace Microsoft.Web.WebView2.Core
{
    public class WebView2RuntimeNotFoundException : Exception
    {
        public WebView2RuntimeNotFoundException(string message) : base(message) { }
    }

    public enum CoreWebView2WebResourceContext { All }

    public enum CoreWebView2ProcessFailedKind { BrowserProcessExited, RenderProcessExited, RenderProcessUnresponsive }

    public enum CoreWebView2CapturePreviewImageFormat { Png, Jpeg }

    public class CoreWebView2EnvironmentOptions
    {
        public CoreWebView2EnvironmentOptions(string additionalBrowserArguments = null) { AdditionalBrowserArguments = additionalBrowserArguments; }
        public string AdditionalBrowserArguments { get; set; }
    }

    public class CoreWebView2Environment
    {
        /// <summary>
        /// Gives a fixed text whatever the folder, so it never throws; WebView2 gives the version
        /// of the installed runtime and throws WebView2RuntimeNotFoundException when none is found.
        /// </summary>
        public static string GetAvailableBrowserVersionString(string browserExecutableFolder = null) { return "stand-in"; }

        /// <summary>
        /// The folders and options are ignored and the task is already complete; WebView2 starts a
        /// browser process with them, so its call really waits.
        /// </summary>
        public static Task<CoreWebView2Environment> CreateAsync(string browserExecutableFolder = null, string userDataFolder = null,
            CoreWebView2EnvironmentOptions options = null)
        {
            return Task.FromResult(new CoreWebView2Environment());
        }

        /// <summary>
        /// The Headers argument is dropped, unlike WebView2, whose response carries the given
        /// headers.
        /// </summary>
        public CoreWebView2WebResourceResponse CreateWebResourceResponse(Stream Content, int StatusCode, string ReasonPhrase, string Headers)
        {
            return new CoreWebView2WebResourceResponse { Content = Content, StatusCode = StatusCode, ReasonPhrase = ReasonPhrase };
        }
    }

    public class CoreWebView2WebResourceResponse
    {
        public Stream Content { get; set; }
        public int StatusCode { get; set; }
        public string ReasonPhrase { get; set; }
    }

    public class CoreWebView2WebResourceRequest
    {
        public string Uri { get; set; }
    }

    public class CoreWebView2WebResourceRequestedEventArgs : EventArgs
    {
        public CoreWebView2WebResourceRequest Request { get; internal set; }
        public CoreWebView2WebResourceResponse Response { get; set; }
    }

    public class CoreWebView2NavigationStartingEventArgs : EventArgs
    {
        public string Uri { get; internal set; }
        public bool Cancel { get; set; }
    }

    public class CoreWebView2NewWindowRequestedEventArgs : EventArgs
    {
        public string Uri { get; internal set; }
        public bool Handled { get; set; }
    }

    public class CoreWebView2WebMessageReceivedEventArgs : EventArgs
    {
        public string Source { get; internal set; }
        public string WebMessageAsJson { get; internal set; }
    }

    public class CoreWebView2ProcessFailedEventArgs : EventArgs
    {
        public CoreWebView2ProcessFailedKind ProcessFailedKind { get; internal set; }
    }

    /// <summary>
    /// This stub never reads any of these settings, so setting them changes nothing; in WebView2
    /// they switch context menus, dev tools, zoom and the like.
    /// </summary>
    public class CoreWebView2Settings
    {
        public bool AreDefaultContextMenusEnabled { get; set; } = true;
        public bool AreDefaultScriptDialogsEnabled { get; set; } = true;
        public bool AreDevToolsEnabled { get; set; } = true;
        public bool AreHostObjectsAllowed { get; set; } = true;
        public bool IsStatusBarEnabled { get; set; } = true;
        public bool IsZoomControlEnabled { get; set; } = true;
        public bool AreBrowserAcceleratorKeysEnabled { get; set; } = true;
        public bool IsBuiltInErrorPageEnabled { get; set; } = true;
        public bool IsGeneralAutofillEnabled { get; set; } = true;
        /// <summary>
        /// WebView2 starts this setting as false; here it starts as true.
        /// </summary>
        public bool IsPasswordAutosaveEnabled { get; set; } = true;
        public bool IsSwipeNavigationEnabled { get; set; } = true;
        public bool IsPinchZoomEnabled { get; set; } = true;
    }

    public class CoreWebView2
    {
        private sealed class Part { public string Geo; public double[] M; }

        private sealed class Node { public double[] M; public Part[] Parts; public bool Shown; }

        private static readonly JavaScriptSerializer Json = new JavaScriptSerializer { MaxJsonLength = int.MaxValue };

        private readonly List<string> filters = new List<string>();
        private readonly Dictionary<string, double[]> geos = new Dictionary<string, double[]>();
        private readonly Dictionary<int, Node> nodes = new Dictionary<int, Node>();
        private HashSet<int> selected = new HashSet<int>();
        private bool scene;
        private string address;
        private string text = "";
        private string view = "Perspective";
        private double[] viewProj, camView, camProj;
        private Point? held;

        public CoreWebView2Settings Settings { get; } = new CoreWebView2Settings();
        public string Source { get; private set; } = "about:blank";

        public event EventHandler<CoreWebView2WebResourceRequestedEventArgs> WebResourceRequested;
        public event EventHandler<CoreWebView2NavigationStartingEventArgs> NavigationStarting;
        /// <summary>
        /// NewWindowRequested and ProcessFailed are never raised in this stub.
        /// </summary>
        public event EventHandler<CoreWebView2NewWindowRequestedEventArgs> NewWindowRequested;
        public event EventHandler<CoreWebView2WebMessageReceivedEventArgs> WebMessageReceived;
        public event EventHandler<CoreWebView2ProcessFailedEventArgs> ProcessFailed;

        /// <summary>What the control shows changed; it paints again.</summary>
        internal event Action Changed;
        internal Size Size;
        internal Color Background = Color.White;
        internal Font Font = Control.DefaultFont;

        /// <summary>
        /// Only a trailing star acts as a wildcard: the rest is matched as a case-insensitive
        /// prefix, and the context is ignored. WebView2 takes a star anywhere in the pattern and
        /// filters by the context.
        /// </summary>
        public void AddWebResourceRequestedFilter(string uri, CoreWebView2WebResourceContext ResourceContext)
        {
            filters.Add(uri.TrimEnd('*'));
        }

        public void Navigate(string uri)
        {
            var starting = new CoreWebView2NavigationStartingEventArgs { Uri = uri };
            // NavigationStarting, WebResourceRequested and the ready message all come
            // synchronously within this call, while WebView2's Navigate returns first and raises
            // its events later.
            NavigationStarting?.Invoke(this, starting);
            if (starting.Cancel)
                return;
            Open(uri, uri, "");
            // Only the navigated address itself is offered to WebResourceRequested; WebView2 also
            // offers each resource the page loads that matches a filter.
            if (filters.Any(f => uri.StartsWith(f, StringComparison.OrdinalIgnoreCase)))
            {
                var request = new CoreWebView2WebResourceRequestedEventArgs { Request = new CoreWebView2WebResourceRequest { Uri = uri } };
                WebResourceRequested?.Invoke(this, request);
                // The host's own page is the 3D view's: it says it is ready.
                scene = request.Response != null && request.Response.StatusCode == 200;
                if (scene)
                    Post("{\"t\":\"ready\",\"dpr\":1}");
            }
            else if (!uri.StartsWith("about:", StringComparison.OrdinalIgnoreCase))
                Fetch(uri);
            Changed?.Invoke();
        }

        public void NavigateToString(string htmlContent)
        {
            Open("about:blank", null, Text(htmlContent));
            Changed?.Invoke();
        }

        public void Reload()
        {
            Navigate(Source);
        }

        private void Open(string source, string shownAddress, string pageText)
        {
            Source = source;
            address = shownAddress;
            text = pageText;
            scene = false;
            nodes.Clear();
            geos.Clear();
            selected.Clear();
            viewProj = null;
            held = null;
        }

        /// <summary>
        /// Other web addresses are downloaded with WebClient and shown as plain text, and a failure
        /// shows the exception's message; WebView2 renders the page or shows its own error page. A
        /// reply that arrives after another navigation, or once the scene is open, is dropped by
        /// the Source check.
        /// </summary>
        private async void Fetch(string uri)
        {
            string page;
            try
            {
                using (var client = new WebClient())
                    page = Text(await client.DownloadStringTaskAsync(uri));
            }
            catch (Exception ex)
            {
                page = ex.Message;
            }
            if (Source == uri && !scene)
            {
                text = page;
                Changed?.Invoke();
            }
        }

        /// <summary>The page's text: no scripts, styles or tags; a block's end breaks the line.</summary>
        private static string Text(string html)
        {
            html = Regex.Replace(html ?? "", @"<(script|style|title)\b.*?</\1\s*>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            html = Regex.Replace(html, @"</?(p|div|h\d|li|tr|br|main|table|ul|ol|pre)\b[^>]*>", "\n", RegexOptions.IgnoreCase);
            html = WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]*>", ""));
            return string.Join("\r\n", html.Split('\n').Select(l => Regex.Replace(l, @"\s+", " ").Trim()).Where(l => l.Length > 0));
        }

        /// <summary>
        /// Draws this stub's own picture, the text or the outlines, synchronously and at least 1 by
        /// 1 pixel; WebView2 captures the rendered page.
        /// </summary>
        public Task CapturePreviewAsync(CoreWebView2CapturePreviewImageFormat imageFormat, Stream imageStream)
        {
            using (var shot = new Bitmap(Math.Max(1, Size.Width), Math.Max(1, Size.Height)))
            {
                using (Graphics g = Graphics.FromImage(shot))
                    Paint(g);
                shot.Save(imageStream, imageFormat == CoreWebView2CapturePreviewImageFormat.Png ? ImageFormat.Png : ImageFormat.Jpeg);
            }
            return Task.CompletedTask;
        }

        /// <summary>What the page is sent: the engine's and the control's batches of ops.</summary>
        public void PostWebMessageAsJson(string webMessageAsJson)
        {
            // Only the scene page reads messages, and only their ops list; any other page drops
            // them, while WebView2 hands every message to the page's script.
            if (!scene)
                return;
            var message = (Dictionary<string, object>)Json.DeserializeObject(webMessageAsJson);
            bool empty = nodes.Count == 0;
            object ops;
            if (!message.TryGetValue("ops", out ops))
                return;
            foreach (Dictionary<string, object> op in (object[])ops)
            {
                Node node;
                nodes.TryGetValue(op.ContainsKey("h") ? Convert.ToInt32(op["h"]) : 0, out node);
                switch ((string)op["o"])
                {
                    case "clr":
                        nodes.Clear();
                        geos.Clear();
                        break;
                    case "geo":
                        geos[(string)op["k"]] = Box(Nums(op["p"]));
                        break;
                    case "add":
                        nodes[Convert.ToInt32(op["h"])] = new Node
                        {
                            M = Nums(op["m"]),
                            Shown = (bool)op["v"],
                            Parts = ((object[])op["parts"]).Cast<Dictionary<string, object>>()
                                .Select(p => new Part { Geo = (string)p["g"], M = p.ContainsKey("m") ? Nums(p["m"]) : null }).ToArray()
                        };
                        break;
                    case "mat":
                        if (node != null) node.M = Nums(op["m"]);
                        break;
                    case "vis":
                        if (node != null) node.Shown = (bool)op["v"];
                        break;
                    case "del":
                        nodes.Remove(Convert.ToInt32(op["h"]));
                        break;
                    case "sel":
                        selected = new HashSet<int>(((object[])op["hs"]).Select(Convert.ToInt32));
                        break;
                    case "std":
                        view = (string)op["v"];
                        Frame();
                        break;
                    case "fit":
                        Frame();
                        break;
                    case "ping":
                        Post("{\"t\":\"frame\",\"id\":" + Convert.ToInt32(op["id"]) + "}");
                        break;
                }
            }
            if (empty && nodes.Count > 0)
                Frame();
            Changed?.Invoke();
        }

        private void Post(string json)
        {
            // The host's WebMessageReceived handlers run synchronously here, even from inside
            // PostWebMessageAsJson or Navigate; WebView2 raises the event later on the UI thread.
            WebMessageReceived?.Invoke(this, new CoreWebView2WebMessageReceivedEventArgs { Source = Source, WebMessageAsJson = json });
        }

        internal void Resize(Size size)
        {
            Size = size;
            if (scene)
                Frame();
        }

        #region input

        internal void Mouse(string kind, MouseEventArgs e)
        {
            if (!scene)
                return;
            // As the page: a left press without Ctrl on a selected object's outline holds it,
            // so that the moves after it drag the selection; the selection is the one before the
            // press.
            if (kind == "down")
                held = e.Button == MouseButtons.Left && (Control.ModifierKeys & Keys.Control) == 0 && OnSelected(e.Location) ? e.Location : (Point?)null;
            string json = "{\"t\":\"mouse\",\"e\":\"" + kind + "\"";
            if (e != null)
                json += ",\"x\":" + e.X + ",\"y\":" + e.Y + ",\"btn\":" + Array.IndexOf(DomButtons, e.Button) + ",\"c\":" + e.Clicks + ",\"n\":0" +
                        ",\"b\":" + DomButtons.Select((b, i) => (e.Button & b) != 0 ? 1 << new[] { 0, 2, 1, 3, 4 }[i] : 0).Sum() +
                        ",\"d\":" + e.Delta * 100 / 120;
            Post(json + "}");
            if (kind == "move" && held != null && (e.Button & MouseButtons.Left) != 0)
                Drag(e.Location);
            else if (kind == "up")
                held = null;
        }

        /// <summary>Whether the point is within the screen box of a selected object's outline.</summary>
        private bool OnSelected(Point at)
        {
            return viewProj != null && selected.Where(nodes.ContainsKey).Select(h => nodes[h].Shown ? Bounds(nodes[h]) : null).Where(b => b != null)
                .Select(b => Corners(b).Select(p => Screen(viewProj, p)).ToArray())
                .Any(c => at.X >= c.Min(p => p.X) && at.X <= c.Max(p => p.X) && at.Y >= c.Min(p => p.Y) && at.Y <= c.Max(p => p.Y));
        }

        /// <summary>
        /// The step from the held point to this one, along the screen's right and up in the scene,
        /// taken along the view onto the floor, goes out as "drag"; a view level with the floor
        /// gives its step with the height left out.
        /// </summary>
        private void Drag(Point to)
        {
            double[] v = camView;
            double ax = (to.X - held.Value.X) * 2 / (camProj[0] * Size.Width), ay = (held.Value.Y - to.Y) * 2 / (camProj[5] * Size.Height);
            double[] d = { v[0] * ax + v[1] * ay, v[4] * ax + v[5] * ay, v[8] * ax + v[9] * ay };
            double k = Math.Abs(v[6]) > 1e-9 ? d[1] / v[6] : 0;
            held = to;
            Post("{\"t\":\"drag\",\"dx\":" + (d[0] - v[2] * k).ToString("R", CultureInfo.InvariantCulture) +
                 ",\"dz\":" + (d[2] - v[10] * k).ToString("R", CultureInfo.InvariantCulture) + "}");
        }

        /// <summary>The buttons in the DOM's order of button numbers.</summary>
        private static readonly MouseButtons[] DomButtons =
            { MouseButtons.Left, MouseButtons.Middle, MouseButtons.Right, MouseButtons.XButton1, MouseButtons.XButton2 };

        internal void Key(string kind, KeyEventArgs e)
        {
            if (!scene)
                return;
            Keys code = e.KeyCode;
            string key = code >= Keys.A && code <= Keys.Z ? (e.Shift ? code.ToString() : code.ToString().ToLowerInvariant())
                : code >= Keys.D0 && code <= Keys.D9 ? ((char)('0' + (code - Keys.D0))).ToString()
                : code == Keys.Space ? " " : code.ToString();
            Post("{\"t\":\"key\",\"e\":\"" + kind + "\",\"kc\":" + (int)code + ",\"k\":" + ((e.Shift ? 1 : 0) | (e.Control ? 2 : 0) | (e.Alt ? 4 : 0)) +
                 ",\"key\":\"" + key + "\"}");
        }

        internal void DragIn()
        {
            if (scene)
                Post("{\"t\":\"dragin\"}");
        }

        #endregion

        #region camera and picture

        private static readonly Dictionary<string, double[]> Directions = new Dictionary<string, double[]>
        {
            { "Top", new double[] { 0, -1, 0 } }, { "Bottom", new double[] { 0, 1, 0 } },
            { "Front", new double[] { 0, 0, -1 } }, { "Back", new double[] { 0, 0, 1 } },
            { "Left", new double[] { 1, 0, 0 } }, { "Right", new double[] { -1, 0, 0 } },
        };

        /// <summary>An orthographic camera looking along the standard view, framing the shown objects.</summary>
        private void Frame()
        {
            if (Size.Width <= 0 || Size.Height <= 0)
                return;
            double[] box = nodes.Values.Where(n => n.Shown).Select(Bounds).Where(b => b != null)
                .DefaultIfEmpty(new double[] { -1, -1, -1, 1, 1, 1 })
                .Aggregate((a, b) => new[] { Math.Min(a[0], b[0]), Math.Min(a[1], b[1]), Math.Min(a[2], b[2]), Math.Max(a[3], b[3]), Math.Max(a[4], b[4]), Math.Max(a[5], b[5]) });
            double[] f;
            if (!Directions.TryGetValue(view, out f))
                f = new[] { -1 / Math.Sqrt(3), -1 / Math.Sqrt(3), -1 / Math.Sqrt(3) };
            double[] up = Math.Abs(f[1]) < 0.99 ? new double[] { 0, 1, 0 } : new double[] { 0, 0, f[1] };
            double[] s = Normal(Cross(f, up)), u = Cross(s, f);
            double[] c = { (box[0] + box[3]) / 2, (box[1] + box[4]) / 2, (box[2] + box[5]) / 2 };
            double r = Math.Max(1e-3, Math.Sqrt(Enumerable.Range(0, 3).Sum(i => Math.Pow(box[i + 3] - box[i], 2))) / 2);
            double hw = 0, hh = 0;
            foreach (double[] p in Corners(box))
            {
                double[] d = { p[0] - c[0], p[1] - c[1], p[2] - c[2] };
                hw = Math.Max(hw, Math.Abs(Dot(d, s)));
                hh = Math.Max(hh, Math.Abs(Dot(d, u)));
            }
            double aspect = (double)Size.Width / Size.Height;
            hw = Math.Max(Math.Max(hw, hh * aspect), 1e-3) * 1.1;
            hh = hw / aspect;
            double[] eye = { c[0] - f[0] * 2 * r, c[1] - f[1] * 2 * r, c[2] - f[2] * 2 * r };
            double[] v =
            {
                s[0], u[0], -f[0], 0, s[1], u[1], -f[1], 0, s[2], u[2], -f[2], 0,
                -Dot(s, eye), -Dot(u, eye), Dot(f, eye), 1
            };
            double near = r * 0.5, far = r * 4;
            double[] p2 = { 1 / hw, 0, 0, 0, 0, 1 / hh, 0, 0, 0, 0, -2 / (far - near), 0, 0, 0, -(far + near) / (far - near), 1 };
            viewProj = Mul(p2, v);
            camView = v;
            camProj = p2;
            Post("{\"t\":\"cam\",\"v\":" + Numbers(v) + ",\"p\":" + Numbers(p2) + ",\"w\":" + Size.Width + ",\"h\":" + Size.Height + ",\"o\":true}");
        }

        internal void Paint(Graphics g)
        {
            g.Clear(scene ? Background : Color.White);
            if (!scene)
            {
                string shown = address == null ? text : address + "\r\n\r\n" + text;
                using (Brush ink = new SolidBrush(Color.FromArgb(0x1A, 0x1A, 0x1A)))
                    g.DrawString(shown, Font, ink, new RectangleF(8, 8, Math.Max(1, Size.Width - 16), Math.Max(1, Size.Height - 16)));
                return;
            }
            if (viewProj == null)
                return;
            using (var pen = new Pen(Color.FromArgb(0x55, 0x55, 0x55)))
            using (var chosen = new Pen(Color.FromArgb(0x1E, 0x78, 0xDC), 2))
            {
                foreach (KeyValuePair<int, Node> n in nodes)
                {
                    double[] box = n.Value.Shown ? Bounds(n.Value) : null;
                    if (box == null)
                        continue;
                    PointF[] c = Corners(box).Select(p => Screen(viewProj, p)).ToArray();
                    for (int i = 0; i < 8; i++)
                        for (int bit = 1; bit < 8; bit <<= 1)
                            if ((i & bit) == 0)
                                g.DrawLine(selected.Contains(n.Key) ? chosen : pen, c[i], c[i | bit]);
                }
            }
        }

        private PointF Screen(double[] m, double[] p)
        {
            double w = m[3] * p[0] + m[7] * p[1] + m[11] * p[2] + m[15];
            double x = (m[0] * p[0] + m[4] * p[1] + m[8] * p[2] + m[12]) / w;
            double y = (m[1] * p[0] + m[5] * p[1] + m[9] * p[2] + m[13]) / w;
            return new PointF((float)((x + 1) / 2 * Size.Width), (float)((1 - y) / 2 * Size.Height));
        }

        /// <summary>An object's bounds in the scene: its parts' geometry through their matrices; null when it has none.</summary>
        private double[] Bounds(Node n)
        {
            var points = new List<double[]>();
            foreach (Part part in n.Parts)
            {
                double[] box;
                if (!geos.TryGetValue(part.Geo, out box) || box == null)
                    continue;
                double[] m = part.M == null ? n.M : Mul(n.M, part.M);
                points.AddRange(Corners(box).Select(p => new[]
                {
                    m[0] * p[0] + m[4] * p[1] + m[8] * p[2] + m[12],
                    m[1] * p[0] + m[5] * p[1] + m[9] * p[2] + m[13],
                    m[2] * p[0] + m[6] * p[1] + m[10] * p[2] + m[14]
                }));
            }
            return points.Count == 0 ? null : Box(points.SelectMany(p => p).ToArray());
        }

        /// <summary>Min x, y, z and max x, y, z of a list of points; null for none.</summary>
        private static double[] Box(double[] p)
        {
            if (p.Length < 3)
                return null;
            var b = new[] { p[0], p[1], p[2], p[0], p[1], p[2] };
            for (int i = 0; i + 2 < p.Length; i += 3)
                for (int k = 0; k < 3; k++)
                {
                    b[k] = Math.Min(b[k], p[i + k]);
                    b[k + 3] = Math.Max(b[k + 3], p[i + k]);
                }
            return b;
        }

        private static IEnumerable<double[]> Corners(double[] b)
        {
            for (int i = 0; i < 8; i++)
                yield return new[] { b[(i & 1) * 3], b[1 + ((i >> 1) & 1) * 3], b[2 + ((i >> 2) & 1) * 3] };
        }

        /// <summary>a * b of column-major 4x4 matrices.</summary>
        private static double[] Mul(double[] a, double[] b)
        {
            var m = new double[16];
            for (int c = 0; c < 4; c++)
                for (int r = 0; r < 4; r++)
                    m[c * 4 + r] = a[r] * b[c * 4] + a[4 + r] * b[c * 4 + 1] + a[8 + r] * b[c * 4 + 2] + a[12 + r] * b[c * 4 + 3];
            return m;
        }

        private static double Dot(double[] a, double[] b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }

        private static double[] Cross(double[] a, double[] b)
        {
            return new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        }

        private static double[] Normal(double[] a)
        {
            double l = Math.Sqrt(Dot(a, a));
            return new[] { a[0] / l, a[1] / l, a[2] / l };
        }

        private static double[] Nums(object o)
        {
            return ((object[])o).Select(x => x == null ? double.NaN : Convert.ToDouble(x, CultureInfo.InvariantCulture)).ToArray();
        }

        private static string Numbers(double[] v)
        {
            return "[" + string.Join(",", v.Select(x => x.ToString("R", CultureInfo.InvariantCulture))) + "]";
        }

        #endregion
    }
}
