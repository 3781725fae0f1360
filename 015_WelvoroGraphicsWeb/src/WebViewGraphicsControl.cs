using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;

using Color = Welvoro.Graphics.Base.Color;

namespace Welvoro.Graphics.Web
{
	/// <summary>
	/// The shared three-dimensional view: a WebView2 that the engines' messages are
	/// played back into, plus the interface handling, so that an engine never has to
	/// know whether the geometry went to OpenGL or to a browser.
	/// </summary>
	/// <remarks>
	/// <para>
	/// The flow is deliberately one-way.  The engine records what it drew
	/// (<see cref="WebGraphicsEngine"/>); this control turns it into JSON and sends it
	/// to the page; the page is the only thing that holds the geometry.  There is no
	/// synchronous call from the page back into the engine while it is drawing.
	/// </para>
	/// <para>
	/// The small amount that does go the other way - the camera and the mouse - is
	/// asynchronous and the engine only ever reads the most recent value.
	/// </para>
	/// </remarks>
	public sealed class WebViewGraphicsControl : UserControl, IGraphicsViewControl
	{
		private const string Origin = "https://coolsim.view/";

		private const string RuntimeMissing =
			"The 3D view needs the Microsoft Edge WebView2 Runtime, which is not installed on this computer.\r\n\r\n" +
			"Install it from https://go.microsoft.com/fwlink/p/?LinkId=2124703 and restart CoolSim.";

		private static readonly System.Drawing.Color SceneBackground =
			System.Drawing.Color.FromArgb(unchecked((int) 0xFFF0F0F0));

		private static readonly bool DevTools =
			System.Environment.GetEnvironmentVariable("COOLSIM_VIEW_DEVTOOLS") == "1";

		private sealed class Ruler
		{
			public double Start;
			public double Spacing;
			public float[] Color;
			public string[] Labels;
			public bool On;
		}

		private static Task<CoreWebView2Environment> environment;
		private static Dictionary<string, byte[]> pageFiles;
		private readonly WebView2 web;
		private readonly Label notice;
		private readonly Panel dropCover;
		private readonly System.Windows.Forms.Timer hoverTimer;
		private readonly System.Windows.Forms.Timer dropTimer;

		private WebGraphicsEngine engine;
		private ViewSync sync;
		private JsonWriter local;
		private int localCount;
		private int flushQueued;
		private bool armed;
		private bool started;
		private bool ready;
		private ViewCamera cam;
		private int nextPing;
		private int lastFrame;
		private bool hoverRaised;
		private bool doubleClick;
		private bool dropDirty;
		private bool snapping;

		// What the view believes it currently is, so that it can be put back the way
		// it was when WebView2 reloads.
		private StandardView currentView;
		private bool scribe;
		private bool ortho;
		private bool shadows;
		private bool suspend;
		private int numSamples;  // accepted and ignored; the page antialiases as it likes
		private Color gradientTop;
		private Color gradientBottom;
		private Ruler rows;
		private Ruler cols;

		// The page reports CSS pixels; the rest of the program thinks in device
		// pixels.  This is the ratio the page reported when it became ready.
		private double dpr = 1;
		private bool lighting = true;
		private bool showTriad = true;
		private Color background = new Color(0.94, 0.94, 0.94, 1.0);

		public WebViewGraphicsControl()
		{
			BackColor = SceneBackground;

			web = new WebView2 { Dock = DockStyle.Fill, DefaultBackgroundColor = SceneBackground, Visible = false };
			notice = new Label
			{
				Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter,
				ForeColor = System.Drawing.Color.FromArgb(unchecked((int) 0xFF666666)),
				Padding = new Padding(16), Visible = false
			};
			dropCover = new Panel
			{ Dock = DockStyle.Fill, BackColor = SceneBackground, BackgroundImageLayout = ImageLayout.Stretch, Visible = false };
			Controls.Add(dropCover);
			Controls.Add(notice);
			Controls.Add(web);

			hoverTimer = new System.Windows.Forms.Timer { Interval = Math.Max(1, SystemInformation.MouseHoverTime) };
			hoverTimer.Tick += HoverTick;
			dropTimer = new System.Windows.Forms.Timer { Interval = 50 };
			dropTimer.Tick += DropTick;

			ResetLocal();
		}

		#region interface

		public event YZeroPlaneInterSectionEventHandler YZeroIntersected;
		public event SceneUpdatedEventHandler SceneUpdated;

		public UserControl BaseControl => this;

		public bool Scribe
		{
			get { return scribe; }
			set
			{
				if (scribe == value) { return; }
				scribe = value;
				Op("view").Prop("scribe", value).End();
				Queue();
				SceneUpdated?.Invoke();
			}
		}

		public bool Ortho
		{
			get { return ortho; }
			set { ortho = value; UpdateProjection(); }
		}

		public bool Lighting
		{
			get { return lighting; }
			// Shadows are only sent on while lighting is also on.
			set { lighting = value; Op("view").Prop("lighting", value).Prop("shadows", value && shadows).End(); Queue(); }
		}

		public bool Shadows
		{
			get { return shadows; }
			set { shadows = value; Op("view").Prop("shadows", lighting && value).End(); Queue(); }
		}

		public bool ShowText
		{
			get { return engine != null && engine.ShowNames; }
			set { if (engine != null) { engine.ShowNames = value; } }
		}

		/// <summary>
		/// Antialiasing is the browser's business here, and always on; the count is
		/// kept only so that callers which asked for it continue to work.
		/// </summary>
		public int NumSamples
		{
			get { return numSamples; }
			set { numSamples = value; }
		}

		public Color BackgroundColor
		{
			get { return background; }
			set { background = value; }
		}

		public bool ShowTriad
		{
			get { return showTriad; }
			set { showTriad = value; Op("view").Prop("triad", value).End(); Queue(); }
		}

		public bool SuspendRendering
		{
			get { return suspend; }
			set { suspend = value; if (!value) { Queue(); } }
		}

		public void InitContext()
		{
			armed = true;
			if (IsHandleCreated) { Start(); }
		}

		public void SetScene(IntPtr sceneptr) { /* there is no Model3D in the browser to observe */ }

		public void SetEngine(IGraphicsEngineWithEvents engine)
		{
			// Detaching before we swap matters: the old engine's state would otherwise
			// live on as something that grows forever.
			if (sync != null)
			{
				this.engine.Detach(sync);
				sync = null;
			}

			this.engine = engine as WebGraphicsEngine;
			// A null engine is allowed and clears the view's engine; any other type is rejected.
			if (engine != null && this.engine == null)
			{
				throw new ArgumentException(
					"The 3D view draws a WebGraphicsEngine; got " + engine.GetType().FullName, "engine");
			}

			// Before the page is ready no sync is taken; OnReady attaches then.
			if (ready && this.engine != null)
			{
				sync = this.engine.Attach(Queue);
			}
		}

		#endregion

		#region start-up

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			if (armed) { Start(); }
		}

		private async void Start()
		{
			// Start can be reached from both InitContext and OnHandleCreated; only the first call
			// does anything.
			if (started) { return; }
			started = true;

			try
			{
				// Throws WebView2RuntimeNotFoundException when no runtime is installed, so the
				// missing-runtime notice is shown before anything is created.
				CoreWebView2Environment.GetAvailableBrowserVersionString();
				CoreWebView2Environment env = await Environment();
				await web.EnsureCoreWebView2Async(env);

				Configure(web.CoreWebView2, env);
				web.Visible = true;
				// The page is served out of this assembly, so there is nothing on disk to find.
				web.CoreWebView2.Navigate(Origin + "index.html");
			}
			catch (WebView2RuntimeNotFoundException)
			{
				ShowNotice(RuntimeMissing);
			}
			catch (Exception ex)
			{
				ShowNotice("The 3D view could not start.\r\n\r\n" + ex.Message);
			}
		}

		private void ShowNotice(string text)
		{
			if (IsDisposed) { return; }
			web.Visible = false;
			notice.Text = text;
			notice.Visible = true;
		}

		private static Task<CoreWebView2Environment> Environment()
		{
			// One environment task is shared by every instance, so all views use the same user
			// data folder and browser process.
			if (environment == null)
			{
				string data = Path.Combine(
					System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData),
					"CoolSim", "WebView2");
				var options = new CoreWebView2EnvironmentOptions(
					// SwiftShader is the CPU path.
					"--enable-unsafe-swiftshader" + (DevTools ? " --remote-debugging-port=9222" : ""));
				environment = CoreWebView2Environment.CreateAsync(null, data, options);
			}
			return environment;
		}

		private void Configure(CoreWebView2 core, CoreWebView2Environment env)
		{
			CoreWebView2Settings s = core.Settings;
			s.AreDefaultContextMenusEnabled = false;
			s.AreDefaultScriptDialogsEnabled = false;
			s.AreDevToolsEnabled = DevTools;
			s.AreHostObjectsAllowed = false;
			s.IsStatusBarEnabled = false;
			s.IsZoomControlEnabled = false;
			s.AreBrowserAcceleratorKeysEnabled = false;
			s.IsBuiltInErrorPageEnabled = false;
			s.IsGeneralAutofillEnabled = false;
			s.IsPasswordAutosaveEnabled = false;
			s.IsSwipeNavigationEnabled = false;
			s.IsPinchZoomEnabled = false;

			core.AddWebResourceRequestedFilter(Origin + "*", CoreWebView2WebResourceContext.All);
			core.WebResourceRequested += (sender, e) => { e.Response = Serve(env, e.Request.Uri); };
			core.NavigationStarting += (sender, e) =>
			{
				if (!e.Uri.StartsWith(Origin, StringComparison.OrdinalIgnoreCase))
				{
					e.Cancel = true;
				}
			};
			core.NewWindowRequested += (sender, e) => { e.Handled = true; };

			core.WebMessageReceived += OnWebMessage;
			core.ProcessFailed += OnProcessFailed;
		}

		private static CoreWebView2WebResourceResponse Serve(CoreWebView2Environment env, string uri)
		{
			// The filter passes only URIs under Origin, so cutting its length leaves the path
			// inside the page, for example "index.html".
			string path = uri.Substring(Origin.Length);
			int cut = path.IndexOfAny(new[] { '?', '#' });
			if (cut >= 0)    { path = path.Substring(0, cut); }

			byte[] bytes;
			if (!PageFiles().TryGetValue(path, out bytes))
			{
				// "no-store" on every answer, found or not, so the browser asks again instead of
				// keeping an old copy.
				return env.CreateWebResourceResponse(null, 404, "Not Found", "Cache-Control: no-store");
			}

			string headers = "Content-Type: " + ContentType(path) + "\r\nCache-Control: no-store";
			return env.CreateWebResourceResponse(new MemoryStream(bytes, writable: false), 200, "OK", headers);
		}

		private static Dictionary<string, byte[]> PageFiles()
		{
			if (pageFiles != null)
			{
				return pageFiles;
			}

			var files = new Dictionary<string, byte[]>(StringComparer.OrdinalIgnoreCase);
			Assembly asm = typeof(WebViewGraphicsControl).Assembly;
			foreach (string name in asm.GetManifestResourceNames())
			{
				// Only names that start with "web/" are served, keyed by the rest of the name,
				// case-insensitively.
				string normalised = name.Replace('\\', '/');
				if (!normalised.StartsWith("web/", StringComparison.Ordinal))
				{
					continue;
				}

				using (Stream s = asm.GetManifestResourceStream(name))
				{
					var buf = new MemoryStream();
					s.CopyTo(buf);
					files[normalised.Substring(4)] = buf.ToArray();
				}
			}
			pageFiles = files;
			return files;
		}

		private static string ContentType(string path)
		{
			switch (Path.GetExtension(path).ToLowerInvariant())
			{
				case ".html":  return "text/html; charset=utf-8";
				case ".js":    return "text/javascript; charset=utf-8";
				case ".woff2": return "font/woff2";
				case ".css":   return "text/css; charset=utf-8";
				default:       return "text/plain; charset=utf-8";
			}
		}

		private void OnProcessFailed(object sender, CoreWebView2ProcessFailedEventArgs e)
		{
			// Everything the page knew is gone; a reload starts it from scratch.
			ready = false;
			cam = null;
			// Detached now; OnReady attaches again after the reload.
			if (sync != null) { engine.Detach(sync); sync = null; }

			try
			{
				// A browser process that has exited cannot be reloaded from this WebView2, so only
				// the notice is left.
				if (e.ProcessFailedKind == CoreWebView2ProcessFailedKind.BrowserProcessExited)
				{
					ShowNotice("The 3D view stopped unexpectedly. Close and reopen the model to restore it.");
					return;
				}
				web.CoreWebView2?.Reload();
			}
			catch (Exception ex)
			{
				ShowNotice("The 3D view stopped unexpectedly.\r\n\r\n" + ex.Message);
			}
		}

		#endregion

		#region camera

		public void InvalidateView() { Ping(); }

		public void HomeView()
		{
			// Animated only when the page is already showing something.
			Op("std").Prop("v", currentView.ToString()).Prop("anim", ready).End();
			Queue();
		}

		public void FitView()
		{
			Op("fit").Prop("anim", ready).End();
			Queue();
		}

		public void SetView(StandardView view)
		{
			currentView = view;
			HomeView();
		}

		public void UpdateProjection()
		{
			Op("view").Prop("ortho", ortho).End();
			Queue();
		}

		#endregion

		#region context

		public void SetGradientColors(Color top, Color bottom)
		{
			gradientTop = top;
			gradientBottom = bottom;
			Op("bg").Floats("top", Geometry.Rgba(top)).Floats("bottom", Geometry.Rgba(bottom)).End();
			Queue();
		}

		public void SetRowLabels(double start, double spacing, Color color, Array labels)
		{
			rows = MakeRuler(rows, start, spacing, color, labels);
			SendRuler("rows", rows);
		}

		public void SetColLabels(double start, double spacing, Color color, Array labels)
		{
			cols = MakeRuler(cols, start, spacing, color, labels);
			SendRuler("cols", cols);
		}

		public void EnableRowLabels(bool enable)
		{
			if (rows == null) { rows = MakeRuler(null, 0, 1, null, null); }
			rows.On = enable;
			Op("rowsOn").Prop("on", enable).End();
			Queue();
		}

		public void EnableColLabels(bool enable)
		{
			if (cols == null) { cols = MakeRuler(null, 0, 1, null, null); }
			cols.On = enable;
			Op("colsOn").Prop("on", enable).End();
			Queue();
		}

		private static Ruler MakeRuler(Ruler old, double start, double spacing, Color color, Array labels)
		{
			var r = new Ruler
			{
				Start = start,
				Spacing = spacing,
				Color = color == null ? new float[] { 0.102f, 0.102f, 0.102f, 1.0f } : Geometry.Rgba(color),
				On = old != null && old.On
			};

			var list = new List<string>();
			if (labels != null)
			{
				foreach (object o in labels)
				{
					list.Add(o?.ToString() ?? string.Empty);
				}
			}
			r.Labels = list.ToArray();
			return r;
		}

		private void SendRuler(string op, Ruler r)
		{
			JsonWriter w = Op(op).Prop("start", r.Start).Prop("spacing", r.Spacing).Floats("color", r.Color)
				.BeginArray("labels");
			foreach (string label in r.Labels)
			{
				w.Value(label);
			}
			w.EndArray().End();
			Queue();
		}

		#endregion

		#region picking

		public List<KeyValuePair<string, Vec3<double>>> GetIntersections(int X, int Y)
		{
			ViewCamera c = cam;
			if (engine == null || c == null)
			{
				return new List<KeyValuePair<string, Vec3<double>>>();
			}

			V3 origin, direction;
			// Control pixels are scaled into the page's CSS pixels, the space the camera's ray is
			// worked out in; no ray gives no hits.
			if (!c.Ray(X * CssPerPixelX(c), Y * CssPerPixelY(c), out origin, out direction))
			{
				return new List<KeyValuePair<string, Vec3<double>>>();
			}
			return engine.Pick(origin, direction);
		}

		public List<KeyValuePair<string, Vec3<double>>> GetMouseIntersections()
		{
			Point p = PointToClient(Control.MousePosition);
			return GetIntersections(p.X, p.Y);
		}

		public List<string> GetBoxIntersections(int startX, int startY, int endX, int endY)
		{
			ViewCamera c = cam;
			// A negative mode means no box pick is made; 1 is passed as the planar flag.
			int planar = ViewCamera.BoxMode(currentView == StandardView.Top, startY, endY);
			if (planar < 0 || engine == null || c == null)
			{
				return new List<string>();
			}

			// Everything below is in the scene's own pixels, because that is
			// what the projection was made from.
			double sx = CssPerPixelX(c);
			double sy = CssPerPixelY(c);
			return engine.BoxPick(c.ViewProj, c.Width, c.Height,
				startX * sx, startY * sy, endX * sx, endY * sy, planar == 1);
		}

		#endregion

		#region images

		public Image GetImage()
		{
			if (InvokeRequired)
			{
				// Pump relies on the UI thread's message loop, so a call from another thread is
				// sent over and waits there.
				return (Image) Invoke(new Func<Image>(GetImage));
			}

			CoreWebView2 core = web.CoreWebView2;
			if (!ready || core == null)
			{
				return null;
			}

			// One good frame.  If the display loop is paused it has to be put to work
			// just long enough for the page to draw one.
			bool wasSuspended = suspend;
			// Flush does nothing while suspended, so the flag is lifted only around this Flush and
			// put back straight after.
			suspend = false;
			int want = Ping();
			Flush();
			suspend = wasSuspended;

			// Waits for a "frame" message at least as new as the ping just sent, for up to 2000
			// ms; a process failure clears ready and ends the wait early.
			Pump(() => lastFrame >= want || !ready, 2000);

			try
			{
				var stream = new MemoryStream();
				Task capture = core.CapturePreviewAsync(CoreWebView2CapturePreviewImageFormat.Png, stream);
				if (!Pump(() => capture.IsCompleted, 5000) ||
				    capture.Status != TaskStatus.RanToCompletion || stream.Length == 0)
				{
					return null;
				}
				stream.Position = 0;

				using (Image image = Image.FromStream(stream))
				{
					// The copy is returned because the Image read from a stream must keep that
					// stream alive; the copy does not.
					return new Bitmap(image);
				}
			}
			catch (Exception)
			{
				return null;
			}
		}

		/// <summary>
		/// Let the message loop run until <paramref name="done"/> says otherwise or the
		/// time is up.
		/// </summary>
		private static bool Pump(Func<bool> done, int timeoutMs)
		{
			var clock = System.Diagnostics.Stopwatch.StartNew();
			while (!done())
			{
				if (clock.ElapsedMilliseconds > timeoutMs) { return false; }
				// DoEvents lets WebView2 deliver its messages and finish its tasks on this thread;
				// without it the wait on the UI thread could never end.
				System.Windows.Forms.Application.DoEvents();
				Thread.Sleep(1);
			}
			return true;
		}

		#endregion

		#region plumbing to the page

		/// <summary>
		/// Scene pixels per control pixel, as the camera actually came out.
		/// </summary>
		private double CssPerPixelX(ViewCamera c) { return ClientSize.Width <= 0 ? 1 / dpr : c.Width / ClientSize.Width; }
		private double CssPerPixelY(ViewCamera c) { return ClientSize.Height <= 0 ? 1 / dpr : c.Height / ClientSize.Height; }

		private void ResetLocal()
		{
			local = new JsonWriter(256);
			local.Begin().BeginArray("ops");
			localCount = 0;
		}

		private JsonWriter Op(string o) { localCount++; return local.Begin().Prop("o", o); }

		/// <summary>After the commands, so the frame it names is the frame that shows them.</summary>
		private int Ping()
		{
			int id = ++nextPing;
			Op("ping").Prop("id", id).End();
			Queue();
			return id;
		}

		/// <summary>
		/// Several changes between ticks share one pass of the message queue; only the
		/// first of them schedules a flush.
		/// </summary>
		private void Queue()
		{
			// The flag is swapped atomically, so calls from any thread between two flushes post
			// one BeginInvoke between them; the rest only add to what that flush will send.
			if (Interlocked.Exchange(ref flushQueued, 1) == 1) { return; }
			try
			{
				if (this.IsHandleCreated && !this.IsDisposed) { BeginInvoke(new Action(Flush)); return; }
			}
			catch (InvalidOperationException) { /* being torn down */ }
			// No flush could be posted, so the flag is cleared again; otherwise every later Queue
			// would return early and nothing would ever be sent.
			Interlocked.Exchange(ref flushQueued, 0);
		}

		private void Flush()
		{
			// Cleared before sending, so a change made while this flush runs schedules a new one
			// rather than being left waiting.
			Interlocked.Exchange(ref flushQueued, 0);
			CoreWebView2 core = web.CoreWebView2;
			if (!ready || suspend || core == null || IsDisposed)
			{
				// Nothing is lost: everything the page has not applied is still in the
				// engine and in what we hold.
				return;
			}

			// Engine commands first: they say what the scene is, and everything the
			// page holds about coordinates is relative to it.
			if (sync != null)
			{
				string engineJson = engine.Drain(sync);
				if (engineJson != null)
				{
					core.PostWebMessageAsJson(engineJson);
					dropDirty = true;
				}
			}

			if (localCount > 0)
			{
				// The local writer is closed and replaced before posting, so ops added from here
				// on go into a fresh batch.
				string json = local.EndArray().End().ToString();
				ResetLocal();
				core.PostWebMessageAsJson(json);
				dropDirty = true;
			}
		}

		private void SendState()
		{
			ResetLocal();
			Op("view").Prop("lighting", lighting).Prop("shadows", lighting && shadows)
				.Prop("scribe", scribe).Prop("ortho", ortho)
				.Prop("triad", showTriad).Prop("cube", true).End();
			// The bottom colour is set together with the top one, so checking the top alone is
			// enough.
			if (gradientTop != null)
			{
				Op("bg").Floats("top", Geometry.Rgba(gradientTop)).Floats("bottom", Geometry.Rgba(gradientBottom)).End();
			}
			if (rows != null)
			{
				SendRuler("rows", rows);
				Op("rowsOn").Prop("on", rows.On).End();
			}
			if (cols != null)
			{
				SendRuler("cols", cols);
				Op("colsOn").Prop("on", cols.On).End();
			}
			// Sent without animation, so the page starts at the standard view rather than moving
			// to it.
			Op("std").Prop("v", currentView.ToString()).Prop("anim", false).End();
		}

		#endregion

		#region messages

		private void OnWebMessage(object sender, CoreWebView2WebMessageReceivedEventArgs e)
		{
			// Messages from any page not under Origin are ignored; navigation elsewhere is also
			// cancelled in Configure.
			if (!e.Source.StartsWith(Origin, StringComparison.OrdinalIgnoreCase))
			{
				return;
			}

			Dictionary<string, object> m;
			try { m = JsonReader.Object(e.WebMessageAsJson); }
			catch (FormatException) { return; }

			switch (JsonReader.Str(m, "t"))
			{
				case "ready":
					OnReady(m);
					break;
				case "cam":
				{
					ViewCamera c = ViewCamera.FromMessage(m);
					if (c != null) { cam = c; }
					break;
				}
				case "mouse":
					OnPageMouse(m);
					break;
				case "key":
					OnPageKey(m);
					break;
				case "drag":
					engine?.Drag(JsonReader.Num(m, "dx"), JsonReader.Num(m, "dz"));
					break;
				case "frame":
					// What the picture has caught up to, which is what an image of it must
					// wait for; kept as the highest so a late one cannot take us back.
					lastFrame = Math.Max(lastFrame, (int) JsonReader.Num(m, "id"));
					SceneUpdated?.Invoke();
					break;
				case "dragin":
					ShowDropCover();
					break;
				case "press":
					// A key pressed on the page closes any menu that is open.
					CloseMenus(ToolStripDropDownCloseReason.AppClicked);
					break;
			}
		}

		private void OnReady(Dictionary<string, object> m)
		{
			// dpr defaults to 1 if the page sends none; it is set before ready so the first
			// conversions already use it.
			dpr = JsonReader.Num(m, "dpr", 1);
			ready = true;
			notice.Visible = false;
			// Whatever was queued before the reload is dropped here and the full state sent again,
			// because the page has started over.
			SendState();
			if (engine != null)
			{
				// A new sync is taken so that the engine sends the whole scene again to the fresh
				// page rather than only what changed.
				if (sync != null) { engine.Detach(sync); }
				sync = engine.Attach(Queue);
			}
			// Flushed at once since the state must go before anything else the page is told.
			Flush();
		}

		/// <summary>
		/// The page knows where the mouse is in CSS pixels; Windows Forms works in
		/// device pixels.  Convert once, here, from the camera that is actually on
		/// screen, so that picking and the cursor readout agree with what was drawn.
		/// </summary>
		private void OnPageMouse(Dictionary<string, object> m)
		{
			ViewCamera c = cam;
			double cx = JsonReader.Num(m, "x"), cy = JsonReader.Num(m, "y");
			// Until the page has reported a camera, the device-pixel ratio from "ready" stands in
			// for the scale.
			double sx = c != null ? 1 / CssPerPixelX(c) : dpr;
			double sy = c != null ? 1 / CssPerPixelY(c) : dpr;
			int x = (int) Math.Round(cx * sx);
			int y = (int) Math.Round(cy * sy);

			switch (JsonReader.Str(m, "e"))
			{
				case "down":
				{
					ClaimFocus();
					int clicks = (int) JsonReader.Num(m, "c", 1);

					// The page counts the clicks; an even count is the second click of a pair.
					doubleClick = clicks >= 2 && clicks % 2 == 0;

					hoverTimer.Stop();
					OnMouseDown(new MouseEventArgs(Button((int) JsonReader.Num(m, "btn")),
					                               doubleClick ? 2 : 1, x, y, 0));
					break;
				}
				case "up":
				{
					var args = new MouseEventArgs(Button((int) JsonReader.Num(m, "btn")),
					                              doubleClick ? 2 : 1, x, y, 0);
					// Forms raises Click before the button comes up, so that an Up handler
					// sees a click that is already over.
					Rectangle client = ClientRectangle;
					// A release outside the client area still raises MouseUp but is no click.
					if (client.Contains(x, y))
					{
						// The page does not know what the control's client area is; it
						// reports every release and this is the one place that knows
						// whether it counted as a click.
						if (doubleClick)
						{
							OnDoubleClick(args);
							OnMouseDoubleClick(args);
						}
						else
						{
							OnClick(args);
							OnMouseClick(args);
						}
					}
					// Reset before MouseUp, so the next press starts from a single click again.
					doubleClick = false;
					OnMouseUp(args);
					break;
				}
				case "move":
				{
					MouseButtons down = Buttons((int) JsonReader.Num(m, "b"));
					OnMouseMove(new MouseEventArgs(down, 0, x, y, 0));

					// Hover is timed only while no button is down and only once per entry; "enter"
					// clears hoverRaised.
					if (down == MouseButtons.None && !hoverRaised)
					{
						hoverTimer.Stop();
						hoverTimer.Start();
					}

					// Only when "n" is 0; the floor point is worked out from the page's CSS
					// coordinates, not from the converted ones.
					if (JsonReader.Num(m, "n") == 0 && c != null && YZeroIntersected != null)
					{
						double wx, wz;
						if (c.FloorPoint(cx, cy, out wx, out wz))
						{
							YZeroIntersected(wx, wz);
						}
					}
					break;
				}
				case "wheel":
				{
					double d = JsonReader.Num(m, "d");
					if (d == 0) { break; }
					// The page's delta is turned into whole Windows notches of 120, at least one;
					// for example d = -250 rounds to 2 steps and gives -240.
					int steps = Math.Max(1, (int) Math.Round(Math.Abs(d) / 100));
					OnMouseWheel(new MouseEventArgs(MouseButtons.None, 0, x, y, Math.Sign(d) * 120 * steps));
					break;
				}
				case "enter":
					hoverRaised = false;
					OnMouseEnter(EventArgs.Empty);
					hoverTimer.Stop();
					hoverTimer.Start();
					break;
				case "leave":
					hoverTimer.Stop();
					OnMouseLeave(EventArgs.Empty);
					break;
			}
		}

		/// <summary>
		/// A key reaches the page only while it holds the focus, so the focus is taken
		/// back to the browser unless it already has it.
		/// </summary>
		private void ClaimFocus()
		{
			// Walk down to the innermost active control.
			Control active = (TopLevelControl as ContainerControl)?.ActiveControl;
			while (active is ContainerControl inner && inner.ActiveControl != null)
			{
				active = inner.ActiveControl;
			}
			if (!ReferenceEquals(active, web))
			{
				web.Focus();
			}
		}

		private void HoverTick(object sender, EventArgs e)
		{
			hoverTimer.Stop();
			if (!hoverRaised)
			{
				hoverRaised = true;
				OnMouseHover(EventArgs.Empty);
			}
		}

		private static MouseButtons Button(int b)
		{
			switch (b)
			{
				case 0: return MouseButtons.Left;
				case 1: return MouseButtons.Middle;
				case 2: return MouseButtons.Right;
				case 3: return MouseButtons.XButton1;
				case 4: return MouseButtons.XButton2;
				default: return MouseButtons.None;
			}
		}

		/// <summary>The DOM's bit positions, which are not Windows Forms'.</summary>
		private static MouseButtons Buttons(int b)
		{
			MouseButtons m = MouseButtons.None;
			if ((b & 1) != 0) { m |= MouseButtons.Left; }
			if ((b & 2) != 0) { m |= MouseButtons.Right; }
			if ((b & 4) != 0) { m |= MouseButtons.Middle; }
			if ((b & 8) != 0) { m |= MouseButtons.XButton1; }
			if ((b & 16) != 0) { m |= MouseButtons.XButton2; }
			return m;
		}

		/// <summary>
		/// A key from the page, replayed through the control's own keyboard handling:
		/// command keys first, then KeyDown, then KeyPress.
		/// </summary>
		private void OnPageKey(Dictionary<string, object> m)
		{
			// Only the low 16 bits are kept so that the page's key code cannot set modifier bits;
			// the modifiers come from the "k" mask alone.
			Keys code = (Keys) ((int) JsonReader.Num(m, "kc") & 0xFFFF);
			int mask = (int) JsonReader.Num(m, "k");
			Keys mods = (((mask & 1) != 0) ? Keys.Shift : Keys.None) |
			            (((mask & 2) != 0) ? Keys.Control : Keys.None) |
			            (((mask & 4) != 0) ? Keys.Alt : Keys.None);
			// Key code and modifiers joined in the form Windows Forms passes as KeyData, for
			// example Control+S is Keys.S | Keys.Control.
			var data = (Keys) ((int) code | (int) mods);

			if (JsonReader.Str(m, "e") != "down")
			{
				OnKeyUp(new KeyEventArgs(data));
				return;
			}

			// Escape on nothing but an open menu closes the menu and goes no further.
			if (code == Keys.Escape && mods == Keys.None &&
			    CloseMenus(ToolStripDropDownCloseReason.Keyboard))
			{
				return;
			}

			// 0x0104 and 0x0100 are the Win32 WM_SYSKEYDOWN and WM_KEYDOWN messages; Alt makes it
			// a system key, as Windows would deliver it.
			var message = Message.Create(Handle, (mods & Keys.Alt) != 0 ? 0x0104 : 0x0100,
			                             new IntPtr((int) code), IntPtr.Zero);
			if (ProcessCmdKey(ref message, data))
			{
				return;
			}

			var down = new KeyEventArgs(data);
			OnKeyDown(down);
			if (down.SuppressKeyPress)
			{
				return;
			}

			char typed = KeyChar(JsonReader.Str(m, "key"), code, mods);
			if (typed != '\0')
			{
				OnKeyPress(new KeyPressEventArgs(typed));
			}
		}

		/// <summary>
		/// The character the keystroke produces, as far as text entry is concerned -
		/// which is what <c>KeyPress</c> means. The page gives the character itself,
		/// with the shift already applied; but a navigation key's value is its name,
		/// not a character, and a command with Alt held is a command, not text.
		/// </summary>
		private static char KeyChar(string key, Keys code, Keys mods)
		{
			if ((mods & Keys.Alt) != 0)
			{
				return '\0';
			}

			if ((mods & Keys.Control) != 0)
			{
				// Control with a letter gives the matching control character, as in Win32.
				return code >= Keys.A && code <= Keys.Z ? (char) (code - Keys.A + 1) : '\0';
			}

			switch (code)
			{
				case Keys.Return:  return '\r';
				case Keys.Back:    return '\b';
				case Keys.Escape:  return (char) 27;
				case Keys.Tab:     return '\t';
				default:
					// A key whose value is longer than one character is a name such as "ArrowLeft"
					// and types nothing.
					return key != null && key.Length == 1 ? key[0] : '\0';
			}
		}

		#endregion

		#region drag and drop

		/// <summary>
		/// While something is dragged over the page, a still picture of the view covers
		/// it, refreshed whenever the page has been sent something new.
		/// </summary>
		private void ShowDropCover()
		{
			if (dropCover.Visible) { return; }
			dropCover.Visible = true;
			dropCover.BringToFront();

			dropTimer.Start();
			// Cleared before the first snapshot, so only what is sent after the cover appears asks
			// for a new picture.
			dropDirty = false;
			Snapshot();
		}

		private void DropTick(object sender, EventArgs e)
		{
			// Only counts while the left, right or middle button is held and the pointer is inside
			// the control; a released button or a pointer that has left ends the cover on the next
			// tick.
			bool over = (Control.MouseButtons & (MouseButtons.Left | MouseButtons.Right | MouseButtons.Middle)) != 0 &&
			            ClientRectangle.Contains(PointToClient(Control.MousePosition));

			if (!over)
			{
				dropTimer.Stop();
				dropCover.Visible = false;

				Image old = dropCover.BackgroundImage;
				dropCover.BackgroundImage = null;
				if (old != null) { old.Dispose(); }
				return;
			}

			// The picture is only taken again when something was sent to the page.
			if (dropDirty)
			{
				dropDirty = false;
				Snapshot();
			}
		}

		/// <summary>Never two at a time.</summary>
		private async void Snapshot()
		{
			CoreWebView2 core = web.CoreWebView2;
			// A capture still running would be overlapped by a second one; a tick that finds one
			// running skips its picture, and dropDirty has already been cleared.
			if (snapping || core == null) { return; }
			snapping = true;
			try
			{
				var stream = new MemoryStream();
				await core.CapturePreviewAsync(CoreWebView2CapturePreviewImageFormat.Png, stream);
				stream.Position = 0;

				using (Image source = Image.FromStream(stream))
				{
					// The new bitmap is a copy, so it stays valid after the source and its stream
					// are gone.
					var shot = new Bitmap(source);
					// The cover may have been hidden or the control disposed while the capture was
					// awaited; then the picture is dropped rather than shown.
					if (dropCover.Visible && !IsDisposed)
					{
						Image old = dropCover.BackgroundImage;
						dropCover.BackgroundImage = shot;
						if (old != null) { old.Dispose(); }
					}
					else { shot.Dispose(); }
				}
			}
			catch (Exception)
			{
				// The last good picture stays.
			}
			finally
			{
				snapping = false;
			}
		}
		#endregion

		#region keyboard

		/// <summary>
		/// Closes every open, auto-closing tool strip drop-down of this thread and says
		/// whether there was any.
		/// </summary>
		private static bool CloseMenus(ToolStripDropDownCloseReason reason)
		{
			var open = new List<ToolStripDropDown>();
			// Collected first and closed afterwards, so that closing a strip does not change the
			// set of windows being enumerated. Where user32 is not to be had (Mono), an open menu
			// takes its keys itself and none is found here.
			try
			{
				EnumThreadWindows(GetCurrentThreadId(), (IntPtr h, IntPtr l) =>
				{
					if (Control.FromHandle(h) is ToolStripDropDown strip && strip.Visible && strip.AutoClose)
					{
						open.Add(strip);
					}
					return true;
				}, IntPtr.Zero);
			}
			catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { }

			foreach (ToolStripDropDown strip in open)
			{
				// Closing one strip can close its child strips too, so visibility is checked
				// again.
				if (strip.Visible) { strip.Close(reason); }
			}
			return open.Count > 0;
		}

		private delegate bool EnumThreadWndProc(IntPtr hWnd, IntPtr lParam);

		[DllImport("user32.dll")]
		private static extern bool EnumThreadWindows(uint threadId, EnumThreadWndProc callback,
		                                             IntPtr lParam);

		[DllImport("kernel32.dll")]
		private static extern uint GetCurrentThreadId();

		#endregion

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Detached first so the engine stops calling Queue on a control that is going
				// away.
				if (sync != null) { engine.Detach(sync); sync = null; }
				ready = false;
				hoverTimer.Dispose();
				dropTimer.Dispose();
				dropCover.BackgroundImage?.Dispose();
				web.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
