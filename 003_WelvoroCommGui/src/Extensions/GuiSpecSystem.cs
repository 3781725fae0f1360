/*
 * Owns a single root view spec and drives it through its lifecycle: each launchable method below
 * passes one stage (setup, build, final initialization, play, defaults, state, close) to the
 * matching calls on Root, with true as the second argument. Root is created on first access and
 * added as a child, so any of these methods, and any search begun from getSearchStart, can run
 * before a root was assigned. Refresh rebuilds the side-parent layout hierarchy from the root's
 * child tree when AutoGenerate is on.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Extensions
{
    public class GuiSpecSystem : PluginableSystem, IGuiSpecSystem
    {
        public GuiSpecSystem()
        {
        }

        /// <summary>
        /// Starts true, so Refresh rebuilds the layout hierarchy unless this is switched off;
        /// Refresh reads the field directly, so an override of AutoGenerate does not change what
        /// Refresh does.
        /// </summary>
        private bool m_autogenerateLayout = true;
        /// <summary>
        /// The accesser of the property AutoGenerate.
        /// </summary>
        [StatePropertyAttribute(FieldTypes.Boolean)]
		[System.ComponentModel.Category("GuiSpecSystem"),
        System.ComponentModel.Description("True, if want to autogenerate layout")]
        public virtual bool AutoGenerate
		{
			get {return this.m_autogenerateLayout;}
			set {this.m_autogenerateLayout = value;}
		}

        private ControlTargets m_controlTarget;
        /// <summary>
        /// The accesser of the property ControlTarget.
        /// </summary>
        public virtual ControlTargets ControlTarget
        {
            get { return this.m_controlTarget; }
            set { this.m_controlTarget = value; }
        }


        protected RootNodeViewSpec m_viewSpec;
        /// <summary>
        /// Lazily created: the first read builds a new root node named RootSpec and adds it as a
        /// child, so later reads return that same instance until the setter replaces it.
        /// </summary>
        public virtual RootNodeViewSpec Root
        {
            get
            {
                if (m_viewSpec==null)
                {
                    m_viewSpec = getNewRootNode(CurrentContext);
                    Add(m_viewSpec);
                }
                return m_viewSpec;
            }
            // Removes the previous root before adding the new one, so only one root spec is a
            // child at a time; the name is reset to RootSpec after the add, whatever the assigned
            // spec was called.
            set 
            {
                if (m_viewSpec != null)
                {
                    Remove(m_viewSpec);
                }
                m_viewSpec = value;
                Add(m_viewSpec);
                m_viewSpec.Name = "RootSpec";
            }
        }


        protected RootNodeViewSpec getNewRootNode(ICommContext context)
        {
            return new RootNodeViewSpec() { Name = "RootSpec" };
        }

        /// <summary>
        /// Depth-first walk: clears the spec's GuiChildLayouts, then records the spec as the side
        /// parent of each of its child view specs under the Gui Layout Hierarchy key and recurses
        /// into that child, so the side-parent links mirror the child tree below the starting spec.
        /// </summary>
        protected void rebuildView(IViewSpec parent)
        {
            parent.GuiChildLayouts = string.Empty;
            foreach (IViewSpec child in parent.GetCommChildren<IViewSpec>(false))
            {
                child.SetSideParent("Gui Layout Hierarchy", parent);
                rebuildView(child);
            }
        }

        #region Launchable Methods


        [LaunchableMethodAttribute("System")]
        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
        }

        /// <summary>
        /// Close-out is two passes over the tree: PrepareForCloseOut returns before CloseOut
        /// starts.
        /// </summary>
        [LaunchableMethodAttribute("System")]
        public override void CloseSystem(ICommContext context)
        {
            Root.PrepareForCloseOut(context);
            Root.CloseOut(context);
        }

        [LaunchableMethodAttribute("System")]
        public virtual void Refresh(ICommContext context)
        {
            if (m_autogenerateLayout)
            {
                rebuildView(this.Root);
            }
        }

        /// <summary>
        /// Runs build, initialize and update on the root in that order; each stage finishes before
        /// the next begins.
        /// </summary>
        [LaunchableMethodAttribute("System")]
        public virtual void Setup( ICommContext context)
        {
            Root.BuildSpec(context, true);
            Root.InitializeSpec(context, true);
            Root.UpdateSpec(context, true);
        }

        [LaunchableMethodAttribute("System")]
        public virtual void Build(ICommContext context)
        {
            Root.Rebuild(context, true);
        }

        [LaunchableMethodAttribute("System")]
        public virtual void FinalInitialize( ICommContext context)
        {
            Root.InitializeControl(context, true);
        }


        [LaunchableMethodAttribute("System")]
        public override void Play( ICommContext context)
        {
            Root.ReadyForUserInput(context, true);
            Root.Play(context, true);
        }

        /// <summary>
        /// Event handlers are detached before Reset and RefreshValues and only reattached after
        /// ReadyForUserInput, so those value changes are made while handlers are off; layout is
        /// performed last, once events are back.
        /// </summary>
        [LaunchableMethodAttribute("System")]
        public virtual void ApplyDefaults( ICommContext context)
        {
            Root.DetachEvents(context, true);
            Root.Reset(context, true);
            Root.RefreshValues(context, true);
            Root.ReadyForUserInput(context, true);
            Root.AttachEvents(context, true);
            Root.PerformLayout(context, true);
        }

        [LaunchableMethodAttribute("System")]
        public virtual void ApplyState( ICommContext context)
        {
            Root.ApplyValues(context, true);
        }

        #endregion

        /// <summary>
        /// Searches start from the root spec rather than from this system; reading Root here
        /// creates it if none exists yet.
        /// </summary>
        protected override ICommBase getSearchStart()
        {
            return this.Root;
        }
    }
}
