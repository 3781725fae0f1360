/*
 * Hosts a PowerViewLegend on the "Design" tab page, found by walking Graphics, RootSpec,
 * MainGraphicsLink and Design in the current application's spec tree. A "ShowLegend" command
 * mounts the legend if needed, passes the command's dictionary values to SetData and shows it;
 * "HideLegend" only hides it. The legend's two events go back out as "EditRange" and "TurnOff"
 * view commands with empty data.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;

namespace Welvoro.CoolSim.Forms.Views {
    public class PowerViewView : ViewBase {

        private PowerViewLegend m_legend;

        public PowerViewView(ICommContext context)
            : base(context) {
            Name = "PowerViewView";
            ShowInTaskbar = false;
        }

        /// <summary>
        /// Only the context is swapped; the tab is looked up again on the next show, so a new
        /// context can move the legend to another tab.
        /// </summary>
        public void Update(ICommContext context) {
            Context = context;
        }

        public PowerViewLegend Legend { get { return m_legend; } }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args) {
            if (args.CommandName == "ShowLegend")
                show(args.Data);
            else if (args.CommandName == "HideLegend" && m_legend != null && !m_legend.IsDisposed)
                m_legend.Visible = false;
        }

        private void show(Dictionary<string, object> data) {
            object scale, unit, counts;
            // A missing or non-PowerScale "Scale", or no Design tab, returns silently and leaves
            // any current legend as it was.
            if (!data.TryGetValue("Scale", out scale) || (scale as PowerScale) == null || !mount())
                return;
            // A missing "Unit" gives an empty string but a non-string one gives null; a "Counts"
            // value that is not an int[] gives null, which SetData treats as all zeros.
            m_legend.SetData((PowerScale)scale, data.TryGetValue("Unit", out unit) ? unit as string : string.Empty,
                data.TryGetValue("Counts", out counts) ? counts as int[] : null,
                count(data, "None"), count(data, "Below"), count(data, "Above"));
            m_legend.Visible = true;
            m_legend.BringToFront();
        }

        /// <summary>
        /// A missing key or a non-int value counts as 0; a boxed long, for example, reads as 0.
        /// </summary>
        private static int count(Dictionary<string, object> data, string key) { object o; return data.TryGetValue(key, out o) && o is int ? (int)o : 0; }

        private bool mount() {
            TabPage tab = designTab();
            if (tab == null) return false;
            // The current legend is reused only if it is alive and already sits on this very tab.
            if (m_legend != null && !m_legend.IsDisposed && ReferenceEquals(m_legend.Parent, tab))
                return true;
            // Any control with the legend's name directly on the tab is removed and disposed
            // before the new one is added.
            foreach (Control stale in tab.Controls.Find(PowerViewLegend.ControlName, false)) {
                tab.Controls.Remove(stale);
                stale.Dispose();
            }
            // It starts hidden; show makes it visible only after SetData has sized and placed it.
            m_legend = new PowerViewLegend { Visible = false };
            m_legend.EditRange += delegate { FireViewPropertyChanged(this, CreateCommandEventArgs("EditRange", new Dictionary<string, object>())); };
            m_legend.TurnOff += delegate { FireViewPropertyChanged(this, CreateCommandEventArgs("TurnOff", new Dictionary<string, object>())); };
            tab.Controls.Add(m_legend);
            return true;
        }

        private TabPage designTab() {
            // Each step is null-guarded, so a missing node or a wrong type anywhere in the chain
            // gives null and mount returns false.
            Welvoro.Comm.Gui.Interfaces.IGuiSpecSystem system = Context == null || Context.CurrentApplication == null ? null : Context.CurrentApplication.GetChildByName("Graphics") as Welvoro.Comm.Gui.Interfaces.IGuiSpecSystem;
            Welvoro.Comm.Gui.ViewSpecs.RootNodeViewSpec root = system == null ? null : system.GetChildByName("RootSpec") as Welvoro.Comm.Gui.ViewSpecs.RootNodeViewSpec;
            Welvoro.Comm.Gui.ViewSpecs.LinkRootViewSpec link = root == null ? null : root.GetChildByName("MainGraphicsLink") as Welvoro.Comm.Gui.ViewSpecs.LinkRootViewSpec;
            Welvoro.Comm.Gui.ViewSpecs.TabViewSpec design = link == null ? null : link.GetChildByName("Design") as Welvoro.Comm.Gui.ViewSpecs.TabViewSpec;
            return design == null || design.ControlProxy == null ? null : design.ControlProxy.RawControl as TabPage;
        }

        protected override void Dispose(bool disposing) {
            if (disposing && m_legend != null && !m_legend.IsDisposed) {
                // The legend is removed from its tab before it is disposed, so the tab no longer
                // holds it.
                if (m_legend.Parent != null)
                    m_legend.Parent.Controls.Remove(m_legend);
                m_legend.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
