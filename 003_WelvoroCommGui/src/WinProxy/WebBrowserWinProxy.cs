/*
 * Hosts a WebView2 control that navigates to the spec's address or shows its blank HTML. Refresh
 * copies both values and calls Start, which also runs when the control's handle is created. Start
 * first ensures the browser core using an environment shared by all instances, then navigates, and
 * reports failures to the application's message library.
 */
using System;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Extensions;
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;

namespace Welvoro.Comm.Gui.WinProxy {
	
	public class WebBrowserWinProxy : WinFormsProxy {
		/// <summary>
		/// Shared by every instance; it is recreated only when null, faulted or cancelled, with its
		/// user data in a folder under the user's Documents.
		/// </summary>
		private static Task<CoreWebView2Environment> s_environment = null;

		private WebView2 m_view;
		private string m_address;
		private string m_blankHtml;
		private bool m_starting;

		protected override void constructControls() {
			base.constructControls();
			m_view=new WebView2 { Dock = DockStyle.Fill };
			m_view.HandleCreated += (_,__) => Start();
			m_control=m_view;
		}

		protected override void initializeControls() {
			var viewSpec = (Welvoro.Comm.Gui.ViewSpecs.WebBrowserViewSpec)ViewSpec;
		}

		public override void Refresh() {
			base.Refresh();
			var viewSpec=(Welvoro.Comm.Gui.ViewSpecs.WebBrowserViewSpec)ViewSpec;
			m_address=viewSpec.Address;
			m_blankHtml=viewSpec.BlankHtml;
			Start();
		}

		internal static Task<CoreWebView2Environment> Environment() {
			if(s_environment==null || s_environment.IsFaulted || s_environment.IsCanceled) {
				var directory=Path.Combine(
						System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile),
						"Documents","CoolSimViewer","Sessions","WEBVIEW2_USER_DATA_FOLDER");
				Directory.CreateDirectory(directory);
				s_environment=CoreWebView2Environment.CreateAsync(null,directory);
			}
			return s_environment;
		}

		private async void Start() {
			// m_starting blocks overlapping runs while an await is pending, so a call made during
			// that time is dropped.
			if(m_starting || m_view.IsDisposed || !m_view.IsHandleCreated) {
				return;
			}
			m_starting=true;
			try {
				if(m_view.CoreWebView2==null) {
					await m_view.EnsureCoreWebView2Async(await Environment());
				}
				if(m_view.IsDisposed) {
					return;
				}
				// An empty or about:blank address shows m_blankHtml when that is set; otherwise a
				// nonempty address is navigated.
				if(string.IsNullOrEmpty(m_address) || m_address=="about:blank") {
					if(!string.IsNullOrEmpty(m_blankHtml)) {
						m_view.CoreWebView2.NavigateToString(m_blankHtml);
						return;
					}
				}
				if(!string.IsNullOrEmpty(m_address)) {
					m_view.CoreWebView2.Navigate(m_address);
				}
			}
			catch(Exception err) {
				ViewSpec.CurrentContext.CurrentApplication.GetMessageLibrary().AddException(err,ViewSpec.CurrentContext);
			}
			finally {
				m_starting=false;
			}
		}
	}
}
