/*
 * Builds the main 3D graphics panel: a viewport filling the panel, with a toolbar docked above it.
 * The toolbar holds print, image, home, fit, perspective, lighting, shadows, object-name,
 * standard-view, undo and redo controls. The first buildSpec creates the viewport, the toolbar,
 * its buttons and the map from each standard view to its menu item GUID; later builds only
 * re-apply the initial view, projection, lighting and toolbar visibility. InitialView is the
 * shared state: it sets the viewport's projection and lighting, picks the View menu item on
 * refresh, and is written back from the viewport when it reports ViewUpdated. HandleCommandEvent
 * keeps the toggle buttons in step with the viewport and turns the object-name toggle into
 * ShowNames or HideNames events.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Graphics.Interfaces;
using ammb = Welvoro.Comm.Base;
using ammc = Welvoro.Comm.Containers;
using amme = Welvoro.Comm.Extensions;
using ammg = Welvoro.Comm.Gui.Interfaces;
using ammvs = Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Graphics.ViewSpecs
{
    public class GraphicsMainViewSpec : PanelViewSpec
    {
        /// <summary>
        /// Copied to the toolbar's Visible flag on every build; the constructor sets it to true.
        /// </summary>
        private bool m_showToolbar;

        /// <summary>
        /// Maps each of the seven standard views to the GUID of its item in the View menu; filled
        /// on the first build and read whenever the View button's selection is set from
        /// InitialView.
        /// </summary>
        private Dictionary<StandardView, string> m_orientationMap;

        /// <summary>
        /// Created on the first build and reused on rebuilds; HandleCommandEvent finds the three
        /// view toggles in it by name.
        /// </summary>
        private ToolBarViewSpec m_toolbar;

        /// <summary>
        /// The viewport child; once it is non-null, later buildSpec calls are treated as rebuilds.
        /// </summary>
        private GraphicsViewportViewSpec m_view;

        private StandardView m_initialView;

        /// <summary>
        /// Kept as a field because refreshValues and the ShowNames/HideNames branches update it
        /// directly, while the other toggles are looked up by name.
        /// </summary>
        private ButtonViewSpec m_toggleTextButton;

        private bool m_disregardShowHide;

        [Category("GraphicsWinManViewSpec")]
        [Description("If true, show the toolbar.")]
        [StateProperty(FieldTypes.Boolean)]
        public bool ShowToolbar { get { return m_showToolbar; } set { m_showToolbar = value; } }
        
        /// <summary>
        /// Drives the viewport's projection and lighting in buildSpec and the View menu selection
        /// in refreshValues, and is overwritten with the viewport's own value on ViewUpdated; it
        /// must be one of the seven views in m_orientationMap or those lookups throw.
        /// </summary>
        [Category("GraphicsViewportViewSpec")]
        [Description("The initial view type.")]
        [StateProperty(FieldTypes.Text)]
        public StandardView InitialView { get { return m_initialView; } set { m_initialView = value; } }
        
        public GraphicsMainViewSpec()
        {
            m_type = ControlTypes.GraphicsMainWin;
            // Fills its place in the window manager's view panel (else the 3D view is 0 x 0).
            Dock = AlignmentTypes.DockFill;

            // Top is not Perspective, so by default the viewport starts with IsOrtho true and
            // lighting off.
            m_initialView = StandardView.Top;

            m_showToolbar = true;

            // The listed properties and toggle button names are applied at the RefreshValues stage
            // and pulled at DoLayout; the three toggle names match buttons created in buildSpec.
            AppliersRunAt = "RefreshValues";
            AppliersPullAt = "DoLayout";
            ApplierProperties = "InitialView,ShowToolbar,Toggle Perspective,Toggle Lighting,Toggle Shadows";

            m_orientationMap = new Dictionary<StandardView, string>();
        }

        /// <summary>
        /// Overridable factory for the viewport; buildSpec calls it only when no viewport exists
        /// yet.
        /// </summary>
        protected virtual GraphicsViewportViewSpec getViewportViewSpec(ICommContext context)
        {
            return new GraphicsViewportViewSpec();
        }

        protected override void buildSpec(ICommContext context)
        {
            // True when a viewport already exists, i.e. on a rebuild, so every block guarded by
            // !buildNew runs only on the first build and no child is added twice.
            bool buildNew = m_view != null;
            if (m_view == null)
            {
                m_view = getViewportViewSpec(context);
                m_view.Name = "Viewport";
            }

            // Projection and lighting follow the initial view on every build: Perspective gives
            // IsOrtho false with lighting on, while Top, Front or any other view gives IsOrtho
            // true with lighting off.
            m_view.InitialView = InitialView;
            m_view.IsOrtho = InitialView != StandardView.Perspective;
            m_view.HasLighting = InitialView == StandardView.Perspective;
            
            m_view.Dock = AlignmentTypes.DockFill;
            if (!buildNew)
            {
                Add(m_view);

                m_toolbar = new ToolBarViewSpec();
                m_toolbar.Name = "ViewportToolbar";
            }
            // Visibility and docking are re-applied on each build so a changed ShowToolbar takes
            // effect on rebuild, while the toolbar itself is only created the first time.
            m_toolbar.Visible = ShowToolbar;
            m_toolbar.Dock = AlignmentTypes.DockTop;
            if (!buildNew)
            {
                Add(m_toolbar);

                // Cleared before the seven View menu items register their GUIDs again.
                m_orientationMap.Clear();

                // Action buttons are paired with the viewport through BuddyId and cannot toggle.
                var print = new ButtonViewSpec();
                print.Name = "Print";
                print.Tooltip = "Print View";
                print.ResourceId = "vp_print.png";
                print.BuddyId = m_view.GUID;
                print.CanToggle = false;
                print.HasImage = true;
                m_toolbar.Add(print);

                var image = new ButtonViewSpec();
                image.Name = "Save Image";
                image.Tooltip = "Save View as Image";
                image.ResourceId = "vp_image.png";
                image.BuddyId = m_view.GUID;
                image.CanToggle = false;
                image.HasImage = true;
                m_toolbar.Add(image);

                var home = new ButtonViewSpec();
                home.Name = "Home Position";
                home.Tooltip = "Home View";
                home.ResourceId = "vp_home.png";
                home.BuddyId = m_view.GUID;
                home.CanToggle = false;
                home.HasImage = true;
                m_toolbar.Add(home);

                var fit = new ButtonViewSpec();
                fit.Name = "Fit to Window";
                fit.Tooltip = "Fit to Window";
                fit.ResourceId = "vp_fit.png";
                fit.BuddyId = m_view.GUID;
                fit.CanToggle = false;
                fit.HasImage = true;
                m_toolbar.Add(fit);

                // The three toggles start from the viewport state set above (InitialView Top
                // leaves perspective and lighting unchecked) and their Checked value is applied at
                // UpdateSpec and RefreshValues.
                var perspective = new ButtonViewSpec();
                perspective.Name = "Toggle Perspective";
                perspective.Tooltip = "Perspective";
                perspective.ResourceId = "vp_perspective.png";
                perspective.BuddyId = m_view.GUID;
                perspective.CanToggle = true;
                perspective.HasImage = true;
                perspective.Checked = !m_view.IsOrtho;
                perspective.ApplierProperties = "Checked";
                perspective.AppliersRunAt = "UpdateSpec,RefreshValues";
                m_toolbar.Add(perspective);

                var lighting = new ButtonViewSpec();
                lighting.Name = "Toggle Lighting";
                lighting.Tooltip = "Lighting";
                lighting.ResourceId = "vp_lighting.png";
                lighting.BuddyId = m_view.GUID;
                lighting.CanToggle = true;
                lighting.HasImage = true;
                lighting.Checked = m_view.HasLighting;
                lighting.ApplierProperties = "Checked";
                lighting.AppliersRunAt = "UpdateSpec,RefreshValues";
                m_toolbar.Add(lighting);

                var shadows = new ButtonViewSpec();
                shadows.Name = "Toggle Shadows";
                shadows.Tooltip = "Shadows";
                shadows.ResourceId = "vp_shadows.png";
                shadows.BuddyId = m_view.GUID;
                shadows.CanToggle = true;
                shadows.HasImage = true;
                shadows.Checked = m_view.HasShadows;
                shadows.ApplierProperties = "Checked";
                shadows.AppliersRunAt = "UpdateSpec,RefreshValues";
                m_toolbar.Add(shadows);

                // Unlike the other buttons, the name toggle is paired with this spec rather than
                // the viewport, matching the Pressed branch of HandleCommandEvent that reacts to
                // it by name.
                m_toggleTextButton = new ButtonViewSpec();
                m_toggleTextButton.Name = "Toggle Text Display";
                m_toggleTextButton.Tooltip = "Object Names";
                m_toggleTextButton.ResourceId = "vp_names.png";
                m_toggleTextButton.BuddyId = this.GUID;
                m_toggleTextButton.CanToggle = true;
                m_toggleTextButton.HasImage = true;
                m_toolbar.Add(m_toggleTextButton);

                // A selection button whose menu items are paired with it rather than with the
                // viewport; each item's GUID is recorded in m_orientationMap.
                var view = new ButtonViewSpec();
                view.Name = "View";
                view.Tooltip = "Standard Views";
                view.ResourceId = "vp_views.png";
                view.BuddyId = m_view.GUID;
                view.IsSelectionButton = true;
                view.HasImage = true;
                m_toolbar.Add(view);

                var persp = new MenuItemViewSpec();
                persp.Label = "3D View";
                persp.Name = "Perspective";
                persp.BuddyId = view.GUID;
                view.Add(persp);
                m_orientationMap[StandardView.Perspective] = persp.GUID;

                var top = new MenuItemViewSpec();
                top.Label = "Top";
                top.Name = "Top";
                top.BuddyId = view.GUID;
                view.Add(top);
                m_orientationMap[StandardView.Top] = top.GUID;

                var bot = new MenuItemViewSpec();
                bot.Label = "Bottom";
                bot.Name = "Bottom";
                bot.BuddyId = view.GUID;
                view.Add(bot);
                m_orientationMap[StandardView.Bottom] = bot.GUID;
                
                var front = new MenuItemViewSpec();
                front.Label = "Front";
                front.Name = "Front";
                front.BuddyId = view.GUID;
                view.Add(front);
                m_orientationMap[StandardView.Front] = front.GUID;

                var back = new MenuItemViewSpec();
                back.Label = "Back";
                back.Name = "Back";
                back.BuddyId = view.GUID;
                view.Add(back);
                m_orientationMap[StandardView.Back] = back.GUID;
                
                var left = new MenuItemViewSpec();
                left.Label = "Left";
                left.Name = "Left";
                left.BuddyId = view.GUID;
                view.Add(left);
                m_orientationMap[StandardView.Left] = left.GUID;

                var right = new MenuItemViewSpec();
                right.Label = "Right";
                right.Name = "Right";
                right.BuddyId = view.GUID;
                view.Add(right);
                m_orientationMap[StandardView.Right] = right.GUID;
                
                // Selects the menu item for the initial view, e.g. Top selects the item labelled
                // Top; a view with no entry in the map throws here.
                view.SelectedId = m_orientationMap[InitialView];

                // Undo and redo are plain buttons paired with the viewport; the shortcut keys
                // appear only in their tooltips.
                var undo = new ButtonViewSpec();
                undo.Name = "Undo";
                undo.Tooltip = "Undo (Ctrl+Z)";
                undo.ResourceId = "Undo.png";
                undo.BuddyId = m_view.GUID;
                undo.CanToggle = false;
                undo.HasImage = true;
                m_toolbar.Add(undo);


                var redo = new ButtonViewSpec();
                redo.Name = "Redo";
                redo.Tooltip = "Redo (Ctrl+Y)";
                redo.ResourceId = "Redo.png";
                redo.BuddyId = m_view.GUID;
                redo.CanToggle = false;
                redo.HasImage = true;
                m_toolbar.Add(redo);


            }
        }

        /// <summary>
        /// Keeps the View menu selection in step with InitialView before the base refresh runs; the
        /// null and Contains checks skip this until the toolbar and its View button exist.
        /// </summary>
        protected override void refreshValues(ICommContext context)
        {
            if (m_toolbar != null && m_toolbar.Contains("View"))
            {
                ((ButtonViewSpec)m_toolbar["View"]).SelectedId = m_orientationMap[InitialView];
            }
            // Once built, the text toggle mirrors the viewport's current flag on every refresh,
            // which overrides any unsynced button state.
            if (m_toggleTextButton != null && m_view != null)
            {
                m_toggleTextButton.Checked = m_view.ShowObjectTexts;
            }
            base.refreshValues(context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);

            // Only update reports from this spec's own viewport are handled; a report from any
            // other sender is ignored.
            if (args.CommandName == "ViewUpdated" && sender is GraphicsViewportViewSpec && sender == m_view)
            {
                ((ButtonViewSpec)
                    m_toolbar.GetChildByName("Toggle Perspective")).Checked = !m_view.IsOrtho;

                ((ButtonViewSpec)m_toolbar.GetChildByName("Toggle Lighting")).Checked 
                    = m_view.HasLighting;

                ((ButtonViewSpec)m_toolbar.GetChildByName("Toggle Shadows")).Checked 
                    = m_view.HasShadows;
                    
                // Copying the viewport's view back into InitialView makes the next refresh select
                // the matching View menu item; the state applier is then updated, the toolbar
                // reset and this spec refreshed.
                InitialView = m_view.InitialView;
                updateStateApplier(false, args.Context);

                m_toolbar.Reset(args.Context, true);
                RefreshValues(args.Context, true);
            }
            else if (args.CommandName == "Pressed" && sender.Name == "Toggle Text Display")
            {
                // The Checked value may arrive as the string "True" or as a bool; the string must
                // match exactly, so "true" or any other value counts as unchecked and hides names.
                if ((args.Data["Checked"] is string && (string)args.Data["Checked"] == "True") ||
                    (args.Data["Checked"] is bool && (bool)args.Data["Checked"]))
                {
                    FireShowNames(true);
                }
                else
                {
                    // Hiding also refreshes and lays out the toggle button straight away.
                    FireHideNames(true);
                    m_toggleTextButton.RefreshValues(args.Context, true);
                    m_toggleTextButton.PerformLayout(args.Context, true);
                }
            }
            else if (args.CommandName == "ShowNames")
            {
                // Sets the name toggle to match a ShowNames command, then resets, refreshes and
                // lays out the button so its checked state is redrawn.
                m_toggleTextButton.Checked = true;
                m_toggleTextButton.MinimalReset(args.Context, true);
                m_toggleTextButton.RefreshValues(args.Context, true);
                m_toggleTextButton.PerformLayout(args.Context, true);
            }
            else if (args.CommandName == "HideNames")
            {
                // Same sequence as the ShowNames branch, with the button unchecked.
                m_toggleTextButton.Checked = false;
                m_toggleTextButton.MinimalReset(args.Context, true);
                m_toggleTextButton.RefreshValues(args.Context, true);
                m_toggleTextButton.PerformLayout(args.Context, true);
            }
        }

        /// <summary>
        /// Registers ViewUpdated, ShowNames and HideNames as data items under GraphicsMainView for
        /// this spec's GUID before the base initialization runs; these are command names
        /// HandleCommandEvent reacts to.
        /// </summary>
        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            var ds = context.CurrentApplication.GetDataSystem(context);
            ds.AddDataItem("ViewUpdated", "GraphicsMainView", GUID, context);
            ds.AddDataItem("ShowNames", "GraphicsMainView", GUID, context);
            ds.AddDataItem("HideNames", "GraphicsMainView", GUID, context);
            base.InitializeSpec(context, recurse);

        }

        /// <summary>
        /// Returns a new viewport with InitialView set to the given orientation; its other settings
        /// keep their defaults.
        /// </summary>
        protected virtual GraphicsViewportViewSpec getViewport(StandardView orientation)
        {
            return new GraphicsViewportViewSpec { InitialView = orientation };
        }

        /// <summary>
        /// Raises a ShowNames command with an empty data dictionary, targeted through buildTarget
        /// in the current context; fireEvent is passed straight to FireEvent.
        /// </summary>
        public virtual void FireShowNames(bool fireEvent)
        {
            var data = new Dictionary<string, object>();
            var target = buildTarget("ShowNames", CurrentContext);
            var args = new CommandEventArgs("ShowNames", target, CurrentContext, data);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Counterpart of FireShowNames that raises HideNames the same way.
        /// </summary>
        public virtual void FireHideNames(bool fireEvent)
        {
            var data = new Dictionary<string, object>();
            var target = buildTarget("HideNames", CurrentContext);
            var args = new CommandEventArgs("HideNames", target, CurrentContext, data);
            FireEvent(args, fireEvent);
        }
    }
}
