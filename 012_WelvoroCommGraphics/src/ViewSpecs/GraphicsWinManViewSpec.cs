/*
 * Builds and runs the graphics view area: a panel of one or two viewports, a left-docked toolbar
 * of layout buttons and, on the primary instance, a hidden second form that holds a nested manager
 * for a second monitor. buildSpec creates these children, and updateSpec replaces the viewports
 * whenever Layout no longer matches the panel's content. refreshValues and applyValues sync button
 * states and show the second form once HasSecondLayout is set and more than one screen exists.
 * Button events reach HandleCommandEvent, which changes Layout or HasSecondLayout and reruns the
 * build steps; closing the second form clears HasSecondLayout.
 */
namespace Welvoro.Comm.Graphics.ViewSpecs
{
    using System;

    using System.ComponentModel;
    using System.Collections.Generic;

    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Gui.WinProxy;
    using Welvoro.Comm.Gui.Interfaces;

    using Welvoro.Graphics.Interfaces;
    using Welvoro.Graphics.Web;
    using Welvoro.Comm.Graphics.Interfaces;

    public class GraphicsWinManViewSpec : PanelViewSpec, IGraphicsManager
    {
        /// <summary>
        /// Chooses the viewports that updateSpec creates; only OneWindow and TwoWindowsVertical
        /// have cases in its switch.
        /// </summary>
        protected GraphicsWindowLayouts m_layout;

        protected ToolBarViewSpec m_toolbar;

        /// <summary>
        /// Created only when IsPrimaryLayout is true, so it stays null on the nested instance;
        /// every use below is guarded by IsPrimaryLayout or a null check.
        /// </summary>
        protected FormViewSpec m_secondLayout;
        /// <summary>
        /// Also created only on the primary instance, which is why updateSpec guards it with
        /// IsPrimaryLayout and refreshValues checks it for null.
        /// </summary>
        protected ButtonViewSpec m_twoMon;
        /// <summary>
        /// Both layout buttons are created on every instance, but only the primary adds them to its
        /// toolbar.
        /// </summary>
        protected ButtonViewSpec m_singleViewButton;
        protected ButtonViewSpec m_dualViewButton;

        protected bool m_isDocked;
        protected bool m_showToolbar;
        /// <summary>
        /// False only on the nested manager that buildSpec creates inside the second form.
        /// </summary>
        protected bool m_isPrimaryLayout;
        protected bool m_hasSecondLayout;

        /// <summary>
        /// Holds the current viewport or splitter; updateSpec empties and refills it when the
        /// layout changes.
        /// </summary>
        protected PanelViewSpec m_viewPanel;

        [
            Category("GraphicsWinManViewSpec"),
            Description("The layout type."),
            StateProperty(FieldTypes.Integer),
        ]
        public GraphicsWindowLayouts Layout
        {
            get { return m_layout; }
            set { m_layout = value; }
        }

        [
            Category("GraphicsWinManViewSpec"),
            Description("If true, the layout is docked."),
            StateProperty(FieldTypes.Boolean),
        ]
        public bool IsDocked
        {
            get { return m_isDocked; }
            set { m_isDocked = value; }
        }

        [
            Category("GraphicsWinManViewSpec"),
            Description("If true, the layout is docked."),
            StateProperty(FieldTypes.Boolean),
        ]
        public bool IsPrimaryLayout
        {
            get { return m_isPrimaryLayout; }
            set { m_isPrimaryLayout = value; }
        }


        [
            Category("GraphicsWinManViewSpec"),
            Description("If true, there is a second workarea."),
            StateProperty(FieldTypes.Boolean),
        ]
        public bool HasSecondLayout
        {
            get { return m_hasSecondLayout; }
            set { m_hasSecondLayout = value; }
        }

        [
            Category("GraphicsWinManViewSpec"),
            Description("If true, show the toolbar."),
            StateProperty(FieldTypes.Boolean),
        ]
        public bool ShowToolbar
        {
            get { return m_showToolbar; }
            set { m_showToolbar = value; }
        }

        /// <summary>
        /// The defaults give one docked viewport, a visible toolbar and no second window.
        /// </summary>
        public GraphicsWinManViewSpec()
        {
            m_type = ControlTypes.GraphicsWindowManager;
            m_layout = GraphicsWindowLayouts.OneWindow;
            m_isDocked = true;
            m_showToolbar = true;
            m_isPrimaryLayout = true;
            m_hasSecondLayout = false;

            AppliersRunAt = "PostRebuild,UpdateSpec";
            ApplierProperties = "Layout,ShowToolbar,HasSecondLayout";

            Dock = AlignmentTypes.DockFill;
        }

        /// <summary>
        /// Extension points called at the end of buildSpec, after the toolbar and its buttons
        /// exist, so overrides can add more children.
        /// </summary>
        protected virtual void addCustomBuild(ICommContext context)
        {
        }
        protected virtual void addCustomBuild2(ICommContext context)
        {
        }
        protected virtual void RefreshPreferences(ICommContext context)
        {
        }

        /// <summary>
        /// Empty override, so the base implementation of refreshSpecProperties does not run for
        /// this spec.
        /// </summary>
        protected override void refreshSpecProperties(ICommContext context)
        {
        }

        protected override void closeOut(ICommContext context)
        {
            base.closeOut(context);
        }

        protected override void buildSpec(ICommContext context)
        {
            // Removing the existing view children first keeps repeated builds from stacking
            // duplicate children.
            Clear<IViewSpec>();

            if (IsPrimaryLayout)
            {
                // The second form starts hidden and fully transparent; applyValues later makes it
                // visible and opaque.
                this.m_secondLayout = new SecondWindow();
                this.m_secondLayout.Name = "SecondLayout";
                this.m_secondLayout.Visible = false;
                this.m_secondLayout.ShowInTaskbar = true;
                this.m_secondLayout.Opacity = 0.0;
                this.m_secondLayout.IsPrimaryScreen = false;
                this.m_secondLayout.AppliersRunAt = "PostRebuild,UpdateSpec";
                // The nested manager is requested from CommFactory by this instance's FullType and
                // then cast, so the factory must return a GraphicsWinManViewSpec or the cast
                // throws.
                GraphicsWinManViewSpec secondWinMan = (GraphicsWinManViewSpec)CommFactory.GetComm(this.FullType);

                secondWinMan.Name = "WinMain2";
                // Marking the nested manager as not primary stops its own buildSpec from creating
                // yet another second window.
                secondWinMan.IsPrimaryLayout = false;
                secondWinMan.Layout = GraphicsWindowLayouts.OneWindow;

                this.m_secondLayout.Add(secondWinMan);
                Add(this.m_secondLayout);
            }

            this.m_viewPanel = new PanelViewSpec();
            this.m_viewPanel.Name = "ViewGrouping";
            this.m_viewPanel.Dock = AlignmentTypes.DockFill;
            Add(this.m_viewPanel);

            this.m_toolbar = new ToolBarViewSpec();
            this.m_toolbar.Name = "MainToolbar";
            this.m_toolbar.IsSmallSize = false;
            // Toolbar visibility follows ShowToolbar only at build time.
            this.m_toolbar.Visible = this.ShowToolbar;
            this.m_toolbar.Dock = AlignmentTypes.DockLeft;
            Add(m_toolbar);

            if (IsPrimaryLayout)
            {
                this.m_twoMon = new ButtonViewSpec();
                this.m_twoMon.Name = "TwoMonitors";
                this.m_twoMon.Tooltip = "Open a second window of views, for a second monitor";
                this.m_twoMon.ResourceId = "tb_DualMonitors.png";
                this.m_twoMon.Label = "Dual\nMonitor";
                // HandleCommandEvent reacts only to buttons whose BuddyId equals this GUID, which
                // routes these buttons back to this manager instance.
                this.m_twoMon.BuddyId = this.GUID;
                this.m_twoMon.CanToggle = true;
                this.m_twoMon.HasImage = true;
                this.m_twoMon.Alignment = AlignmentTypes.CenterMiddle;
                this.m_twoMon.Checked = false;
                this.m_twoMon.AppliersRunAt = "PostRebuild,UpdateSpec";
                this.m_twoMon.ApplierProperties = "Checked";
                this.m_toolbar.Add(this.m_twoMon);
            }

            this.m_dualViewButton = new ButtonViewSpec();
            this.m_dualViewButton.Name = "TwoWindowsVertical";
            this.m_dualViewButton.Tooltip = "Two views side by side";
            this.m_dualViewButton.ResourceId = "tb_Two_Viewports_Button_48x48.png";
            this.m_dualViewButton.Label = "Split\nView";
            this.m_dualViewButton.BuddyId = this.GUID;
            this.m_dualViewButton.CanToggle = true;
            this.m_dualViewButton.HasImage = true;
            // Reflects the current layout; for example, with Layout TwoWindowsVertical this button
            // starts checked and the single-view button starts unchecked.
            this.m_dualViewButton.Checked = (Layout == GraphicsWindowLayouts.TwoWindowsVertical);
            this.m_dualViewButton.AppliersRunAt = "UpdateSpec,RefreshValues";
            this.m_dualViewButton.ApplierProperties = "Checked";
            this.m_dualViewButton.Visible = true;
            this.m_dualViewButton.Alignment = AlignmentTypes.CenterMiddle;

            // On the nested manager the button exists but is never placed on the toolbar, so the
            // field is still non-null there.
            if (IsPrimaryLayout)
            {
                this.m_toolbar.Add(this.m_dualViewButton);
            }

            this.m_singleViewButton = new ButtonViewSpec();
            this.m_singleViewButton.Name = "OneWindow";
            this.m_singleViewButton.Tooltip = "One view";
            this.m_singleViewButton.ResourceId = "tb_One_Viewport_Button_48x48.png";
            this.m_singleViewButton.Label = "Single\nView";
            this.m_singleViewButton.BuddyId = this.GUID;
            this.m_singleViewButton.CanToggle = true;
            this.m_singleViewButton.HasImage = true;
            this.m_singleViewButton.Checked = (Layout == GraphicsWindowLayouts.OneWindow);
            this.m_singleViewButton.AppliersRunAt = "UpdateSpec,RefreshValues";
            this.m_singleViewButton.ApplierProperties = "Checked";
            this.m_singleViewButton.Visible = true;
            this.m_singleViewButton.Alignment = AlignmentTypes.CenterMiddle;
            if (IsPrimaryLayout)
            {
                this.m_toolbar.Add(this.m_singleViewButton);
            }
            // The hooks run on both primary and nested instances.
            addCustomBuild(context);
            addCustomBuild2(context);

        }

        protected override void rebuild(ICommContext context)
        {
            base.rebuild(context);
        }

        protected override void updateSpec(ICommContext context)
        {
            base.updateSpec(context);

            // A StateApplierContainer at index 0 is skipped, so counter points at the real layout
            // child.
            int counter = 0;
            if (this.m_viewPanel[0] is StateApplierContainer)
            {
                counter = 1;
            }

            // Skips the rebuild when the panel already shows the current layout. For example,
            // Layout OneWindow with a child named Primary at counter returns early. A splitter
            // named TwoWindowsVertical matches that layout. A panel holding nothing beyond counter
            // always rebuilds.
            if (m_viewPanel.Count != counter && (Layout == GraphicsWindowLayouts.OneWindow ? m_viewPanel[counter].Name == "Primary" : Layout.ToString() == m_viewPanel[counter].Name)) return;

            // A copy of the children is iterated, so the loop never enumerates the panel itself
            // while each child is closed out.
            foreach (ICommBase child in new List<ICommBase>(this.m_viewPanel))
            {
                if (child is IViewSpec) ((IViewSpec)child).PrepareForCloseOut(context);
                child.CloseOut(context);
            }
            this.m_viewPanel.Clear<IViewSpec>();

            // Read before rebuilding, then used at the end to set the TwoMonitors button or hide a
            // nested manager.
            bool hasMany = HasMultipleMonitors(context);
            GraphicsMainViewSpec primaryViewport = getViewport(StandardView.Perspective, "Primary");

            switch (Layout)
            {
                case GraphicsWindowLayouts.OneWindow:
                    {
                        this.m_viewPanel.Add(primaryViewport);

                        break;
                    }
                case GraphicsWindowLayouts.TwoWindowsVertical:
                    {
                        // The splitter is named after Layout, so the check above recognises it on
                        // the next call. IsHorizontal false places Primary in perspective beside
                        // Secondary in front view.
                        SplitterViewSpec splitter = new SplitterViewSpec();
                        splitter.Name = Layout.ToString();
                        splitter.IsHorizontal = false;
                        splitter.Dock = AlignmentTypes.DockFill;
                        this.m_viewPanel.Add(splitter);

                        splitter.Add(getViewport(StandardView.Perspective, "Primary"));
                        splitter.Add(getViewport(StandardView.Front, "Secondary"));

                        break;
                    }
            }

            // Only the new top-level child is built and initialized recursively. The panel as a
            // whole then goes through UpdateSpec, Rebuild and InitializeControl in that order to
            // create its controls.
            IViewSpec newView = (IViewSpec)this.m_viewPanel[counter];
            newView.BuildSpec(context, true);
            newView.InitializeSpec(context, true);

            // these update the GUI
            this.m_viewPanel.UpdateSpec(context, true);
            this.m_viewPanel.Rebuild(context, true);
            this.m_viewPanel.InitializeControl(context, true);

            // With a single screen, the primary unchecks and disables TwoMonitors, and a nested
            // manager hides itself.
            if (IsPrimaryLayout)
            {
                if (this.m_twoMon.Checked && !hasMany)
                {
                    this.m_twoMon.Checked = false;
                }
                this.m_twoMon.Enabled = hasMany;
            }
            else
            {
                if (!hasMany)
                {
                    this.Visible = false;
                }
            }
        }

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);

            // Registers the two names that HandleCommandEvent handles for the primary, tied to
            // this GUID.
            if (IsPrimaryLayout)
            {
                IDataSystem ds = context.CurrentApplication.GetDataSystem(context);
                ds.AddDataItem("AppForm.TitleChange", "PrimaryGraphics", GUID, context);
                ds.AddDataItem("AppIsUp", "PrimaryGraphics", GUID, context);
            }
        }

        public override void initializeControl(ICommContext context)
        {
            base.initializeControl(context);
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);


            // Primary only. TwoMonitors mirrors HasSecondLayout, and the layout buttons are
            // disabled while the second window is requested. In that case applyValues also runs to
            // show the window. Each button then gets Reset and RefreshValues so its new state
            // takes effect.
            if (this.m_twoMon != null && IsPrimaryLayout)
            {
                bool hasMany = HasMultipleMonitors(context);
                this.m_twoMon.Enabled = hasMany;
                this.m_twoMon.Checked = HasSecondLayout;
                this.m_twoMon.Reset(context, true);
                this.m_twoMon.RefreshValues(context, true);

                if (this.HasSecondLayout)
                {
                    this.m_singleViewButton.Enabled = false;
                    this.m_dualViewButton.Enabled = false;
                    this.applyValues(context);
                }
                else
                {
                    this.m_singleViewButton.Enabled = true;
                    this.m_dualViewButton.Enabled = true;
                }
                this.m_singleViewButton.Reset(context, true);
                this.m_singleViewButton.RefreshValues(context, true);
                this.m_dualViewButton.Reset(context, true);
                this.m_dualViewButton.RefreshValues(context, true);

            }
        }

        protected override void applyValues(ICommContext context)
        {
            if (IsPrimaryLayout)
            {
                bool multipleMonitors = HasMultipleMonitors(context);

                // Shows the second form only when it is requested, not already visible and more
                // than one screen exists. It is made visible at opacity 0 while its controls are
                // built and reset, and becomes opaque only afterwards. It then refreshes, lays out
                // and activates.
                if (HasSecondLayout && !this.m_secondLayout.Visible && multipleMonitors)
                {
                    this.m_secondLayout.UnSkipAll();
                    this.m_secondLayout.Visible = true;
                    this.m_secondLayout.Opacity = 0;
                    this.updateStateApplier(true, context);
                    this.m_secondLayout.UpdateSpec(context, true);
                    this.m_secondLayout.Rebuild(context, true);
                    this.m_secondLayout.InitializeControl(context, true);
                    this.updateStateApplier(true, context);

                    this.m_secondLayout.Reset(context, true);

                    this.m_secondLayout.Opacity = 1;

                    this.m_secondLayout.RefreshValues(context, true);
                    this.m_secondLayout.PerformLayout(context, true);
                    this.m_secondLayout.Activate(context, false);
                }
            }

            // The base applier runs on every call, whether or not the second form was shown.
            base.applyValues(context);
        }

        protected virtual bool HasMultipleMonitors(ICommContext context)
        {
            // Needs at least two screens; for example, one screen gives false, which disables
            // TwoMonitors.
            return context.CurrentApplication.Session.ScreenManager.GetScreens(context).Count > 1;
        }

        /// <summary>
        /// Returns a new, unbuilt spec on each call; updateSpec builds it through the child at
        /// counter.
        /// </summary>
        protected virtual GraphicsMainViewSpec getViewport(StandardView orientation, string name)
        {
            GraphicsMainViewSpec comm = new GraphicsMainViewSpec();
            comm.InitialView = orientation;
            comm.Name = name;

            return comm;

        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // For TwoMonitors, HasSecondLayout takes the button state. The form is hidden before
            // RefreshValues and ApplyValues so that the not-visible test in applyValues lets it be
            // shown again.
            if ((args.CommandName == "Checked") && (sender is ButtonViewSpec) && (((ButtonViewSpec)sender).BuddyId == GUID))
            {
                ButtonViewSpec bvs = (ButtonViewSpec)(sender);
                if (bvs.Name == "TwoMonitors")
                {
                    HasSecondLayout = bvs.Checked;
                    if (m_secondLayout != null)
                    {
                        this.m_secondLayout.Visible = false;
                        this.m_secondLayout.UnSkipAll();
                        this.RefreshValues(args.Context, true);
                        this.ApplyValues(args.Context, true);
                    }
                }
                else
                {
                    // Checked events from other buttons of this manager go to the base handler.
                    base.HandleCommandEvent(sender, args);
                }
            }

            else if ((args.CommandName == "ValueChanged") && (sender is ButtonViewSpec) && (((ButtonViewSpec)sender).BuddyId == GUID))
            {
                // A layout button that became checked sets Layout and unchecks the other button.
                // OneWindow marks a change only if Layout differs, while TwoWindowsVertical always
                // marks one. So clicking Split View while it is already split still rebuilds.
                ButtonViewSpec bvs = (ButtonViewSpec)(sender);
                if (bvs.Checked)
                {
                    if (bvs.Name == "OneWindow" || bvs.Name == "TwoWindowsVertical")
                    {
                        bool changed = false;
                        if (bvs.Name == "OneWindow")
                        {
                            if (Layout != GraphicsWindowLayouts.OneWindow)
                            {
                                Layout = GraphicsWindowLayouts.OneWindow;
                                changed = true;
                            }
                            m_dualViewButton.Checked = false;
                        }
                        else if (bvs.Name == "TwoWindowsVertical")
                        {
                            Layout = GraphicsWindowLayouts.TwoWindowsVertical;
                            changed = true;
                            m_singleViewButton.Checked = false;
                        }

                        if (changed)
                        {
                            // Runs the full sequence in order: close out old views, build,
                            // initialize, update, rebuild, initialize controls, reset, refresh,
                            // then lay out the parent. The parent must be an IViewSpec for the
                            // cast.
                            this.updateStateApplier(false, args.Context);
                            // The views shown so far are closed out, as updateSpec does, before
                            // BuildSpec drops them with their panel.
                            this.m_viewPanel.PrepareForCloseOut(args.Context);
                            this.m_viewPanel.CloseOut(args.Context);
                            this.BuildSpec(args.Context, true);
                            this.updateStateApplier(false, args.Context);
                            this.InitializeSpec(args.Context, true);
                            this.UpdateSpec(args.Context, true);
                            this.Rebuild(args.Context, true);
                            this.InitializeControl(args.Context, true);
                            this.Reset(args.Context, true);
                            this.RefreshValues(args.Context, true);
                            ((IViewSpec)this.Parent).PerformLayout(args.Context, true);
                            // Only this rebuild path passes a ValueChanged event to the base, and
                            // it returns, so the TwoMonitors check below is skipped.
                            base.HandleCommandEvent(sender, args);
                            return;
                        }
                    }
                }

                // Unchecking TwoMonitors clears HasSecondLayout. On the primary it also hides the
                // second form and calls the lowercase refresh and apply steps directly.
                if (bvs.Name == "TwoMonitors" && !bvs.Checked)
                {
                    HasSecondLayout = false;
                    if (m_secondLayout != null && IsPrimaryLayout)
                    {
                        this.m_secondLayout.Visible = this.HasSecondLayout;
                        m_secondLayout.Reset(args.Context, true);
                        m_secondLayout.RefreshValues(args.Context, true);
                        this.refreshValues(args.Context);
                        this.applyValues(args.Context);
                    }
                }

            }
            else if (args.CommandName == "AppForm.TitleChange")
            {
                if (IsPrimaryLayout)
                {
                    // The data entry must be a string, or the cast throws; the second form's title
                    // is that text plus a suffix.
                    this.m_secondLayout.Title = (string)args.Data["CurrentTitle"] + " (Second Window)";
                    this.m_secondLayout.UpdateCurrentTitle(args.Context);
                }
            }
            else if (args.CommandName == "AppIsUp")
            {
                if (IsPrimaryLayout)
                {
                    // Non-recursive apply, so a HasSecondLayout already true at that point opens
                    // the second window.
                    this.ApplyValues(args.Context, false);
                }
            }

            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }

        /// <summary>
        /// Form used as the second window. When it closes, it hides itself, clears HasSecondLayout
        /// on the parent manager and resets and refreshes that manager, which unchecks TwoMonitors
        /// and re-enables the layout buttons through refreshValues.
        /// </summary>
        private class SecondWindow : FormViewSpec
        {
            public override void FireWindowClosed(bool fireEvent)
            {
                ICommBase parent = Parent;
                if (parent is GraphicsWinManViewSpec)
                {
                    GraphicsWinManViewSpec winMgr = (GraphicsWinManViewSpec)parent;
                    winMgr.HasSecondLayout = false;
                    this.Visible = false;
                    winMgr.Reset(winMgr.CurrentContext, true);
                    winMgr.RefreshValues(winMgr.CurrentContext, true);
                }
            }
        }
    }
}
