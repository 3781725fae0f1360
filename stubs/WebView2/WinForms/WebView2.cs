// Stands for Microsoft.Web.WebView2.WinForms, the Windows Forms control of Microsoft's WebView2
// package, whose Edge runtime cannot run here. Only the members the suite calls. The control shows
// what its CoreWebView2 (the stand-in browser core) paints, and hands it its size, its mouse, its
// keys and a drag entering it, as a browser hands them to its page.
using System;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;

namespace Microsoft.Web.WebView2.WinForms
{
    public class WebView2 : Control
    {
        public WebView2()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint |
                     ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            AllowDrop = true;
        }

        public CoreWebView2 CoreWebView2 { get; private set; }

        public Color DefaultBackgroundColor { get; set; } = Color.White;

        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            if (CoreWebView2 == null)
            {
                CoreWebView2 = new CoreWebView2 { Background = DefaultBackgroundColor, Font = Font, Size = ClientSize };
                CoreWebView2.Changed += () => Invalidate();
            }
            return Task.FromResult(0);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            CoreWebView2?.Paint(e.Graphics);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            CoreWebView2?.Resize(ClientSize);
        }

        // The page takes every key; what is a command is for its host to say.
        protected override bool IsInputKey(Keys keyData) { return true; }
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData) { return false; }

        protected override void OnMouseDown(MouseEventArgs e) { Focus(); base.OnMouseDown(e); CoreWebView2?.Mouse("down", e); }
        protected override void OnMouseUp(MouseEventArgs e) { base.OnMouseUp(e); CoreWebView2?.Mouse("up", e); }
        protected override void OnMouseMove(MouseEventArgs e) { base.OnMouseMove(e); CoreWebView2?.Mouse("move", e); }
        protected override void OnMouseWheel(MouseEventArgs e) { base.OnMouseWheel(e); CoreWebView2?.Mouse("wheel", e); }
        protected override void OnMouseEnter(EventArgs e) { base.OnMouseEnter(e); CoreWebView2?.Mouse("enter", null); }
        protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); CoreWebView2?.Mouse("leave", null); }
        protected override void OnKeyDown(KeyEventArgs e) { base.OnKeyDown(e); CoreWebView2?.Key("down", e); }
        protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); CoreWebView2?.Key("up", e); }
        protected override void OnDragEnter(DragEventArgs e) { base.OnDragEnter(e); CoreWebView2?.DragIn(); }
    }
}
