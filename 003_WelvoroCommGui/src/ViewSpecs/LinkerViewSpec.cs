/*
 * Acts as a placeholder view spec with no control of its own that redirects every lifecycle step
 * to another view spec named by LinkPath. The target is found with FindObject on first use and
 * cached until LinkPath is set again. On InitializeSpec the linker writes its own GUID into the
 * target's LinkPath, so a LinkRootViewSpec target can reach the linker in return. Each forward
 * logs a ">Name<" marker in m_methodsRun. GetNextToApply and GetDownlink go through the linked
 * root to the content it wraps.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;
using System.ComponentModel;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class LinkerViewSpec : NullProxyViewSpec, ILinkerViewSpec
    {
        string m_linkPath;

        /// <summary>
        /// Null until the first successful lookup, and cleared whenever LinkPath is assigned.
        /// </summary>
        ILinkerViewSpec m_cachedLink;
        [StateProperty(FieldTypes.Text)]
        [Description("The path to inserting child viewspec.")]
        [Category("LinkerViewSpec")]
        public virtual string LinkPath
        {
            get { return m_linkPath; }
            set
            {
                m_linkPath = value;
                // Clearing the cache makes the next GetLinkedViewSpec resolve the new path instead
                // of returning the object found for the old one.
                m_cachedLink = null;
            }
        }

        /// <summary>
        /// The getter always returns null and the setter discards its value. The linker relies on
        /// its parent's and target's proxies, as GetUplink and GetDownlink show.
        /// </summary>
        [Browsable(false)]
        public override IControlProxy ControlProxy
        {
            get
            {
                return null;
            }
            set
            {
            }
        }

        public LinkerViewSpec() : base()
        {
            m_cachedLink = null;
        }

        public virtual ILinkerViewSpec GetLinkedViewSpec(ICommContext context)
        {
            // An empty or null LinkPath skips the lookup and returns the cache, which is null
            // after any assignment of LinkPath. If FindObject finds nothing, the cache stays null
            // and the next call searches again.
            if (!string.IsNullOrEmpty(LinkPath) && m_cachedLink == null)
            {
                m_cachedLink = FindObject<ILinkerViewSpec>(LinkPath, context);
            }

            return m_cachedLink;
        }

        public override void BuildSpec(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">BuildSpec<");

            // This and the other non-?. forwards throw NullReferenceException when no target is
            // resolved, so LinkPath must name an existing ILinkerViewSpec before the lifecycle
            // runs.
            GetLinkedViewSpec(context).BuildSpec(context, recurse);
        }

        public override void UpdateSpec(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">UpdateSpec<");
            GetLinkedViewSpec(context).UpdateSpec(context, recurse);
        }

        public override void Rebuild(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">Rebuild<");
            GetLinkedViewSpec(context).Rebuild(context, recurse);
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">InitializeSpec<");

            var linked = GetLinkedViewSpec(context);
            // Assigning only on a difference matters because the LinkPath setter clears the
            // target's cache. Writing the same GUID on every initialization would force a fresh
            // FindObject each time.
            if (linked.LinkPath != GUID)
            {
                linked.LinkPath = GUID;
            }

            // This second call returns the cached target found at the start of the method.
            GetLinkedViewSpec(context).InitializeSpec(context, recurse);
        }

        public override void InitializeControl(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">InitializeControl<");

            GetLinkedViewSpec(context).InitializeControl(context, recurse);
        }

        public override void Activate(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">Activate<");
            GetLinkedViewSpec(context).Activate(context, recurse);
        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">RefreshValues<");
            GetLinkedViewSpec(context).RefreshValues(context, recurse);
        }

        public override void PreLayout(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">PreLayout<");
            GetLinkedViewSpec(context).PreLayout(context, recurse);
        
        }

        public override void InnerDoLayout(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">InnerDoLayout<");
            GetLinkedViewSpec(context).InnerDoLayout(context, recurse);

        }

        public override void PostLayout(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">PostLayout<");
            GetLinkedViewSpec(context).PostLayout(context, recurse);
            
        }

        public override void ApplyValues(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">ApplyValues<");
            GetLinkedViewSpec(context).ApplyValues(context, recurse);
        }

        public override void Reset(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">Reset<");
            GetLinkedViewSpec(context).Reset(context, recurse);
        }

        public override void ValidateValues(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">ValidateValues<");
            GetLinkedViewSpec(context).ValidateValues(context, recurse);
        }
        public override void PrepareForCloseOut(ICommContext context)
        {
            m_methodsRun.Add(">PrepareForCloseOut<");
            // Closing uses ?. so a linker whose path never resolved can still be closed without an
            // exception.
            GetLinkedViewSpec(context)?.PrepareForCloseOut(context);
        }

        public override void CloseOut(ICommContext context)
        {
            m_methodsRun.Add(">CloseOut<");
            GetLinkedViewSpec(context)?.CloseOut(context);
        }

        public override void AttachEvents(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">AttachEvents<");
            GetLinkedViewSpec(context).AttachEvents(context, recurse);

        }
        public override void DetachEvents(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">DetachEvents<");
            GetLinkedViewSpec(context).DetachEvents(context, recurse);

        }

        public override void ReadyForUserInput(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">ReadyForUserInput<");
            GetLinkedViewSpec(context).ReadyForUserInput(context, recurse);

        }

        public override void DoIntermediateUpdates(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">DoIntermediateUpdates<");
            GetLinkedViewSpec(context).DoIntermediateUpdates(context, recurse);
        }

        public override void StartBlockOperation(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">StartBlockOperation<");
            GetLinkedViewSpec(context).StartBlockOperation(context, recurse);
        }

        public override void EndBlockOperation(ICommContext context, bool recurse)
        {
            m_methodsRun.Add(">EndBlockOperation<");
            GetLinkedViewSpec(context).EndBlockOperation(context, recurse);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            var linked = GetLinkedViewSpec(args.Context);
            var handler = (IBasicCommandHandler)linked;
            // EventHandlingDepth is one higher on the target only for the duration of the
            // forwarded call.
            ++handler.EventHandlingDepth;
            handler.HandleCommandEvent(sender, args);
            --handler.EventHandlingDepth;

        }

        public virtual IControlProxy GetUplink(ICommContext context)
        {
            // Parent must be an IViewSpec, or the cast throws. Its ControlProxy is the control
            // above the link.
            return ((IViewSpec)Parent).ControlProxy;
        }

        public virtual IControlProxy GetDownlink(ICommContext context)
        {
            ILinkerViewSpec linked = GetLinkedViewSpec(context);
            // With a LinkRootViewSpec target, this gives that root's child ControlProxy.
            return linked.GetDownlink(context);
        }

        /// <summary>
        /// Uses CurrentContext rather than a passed context. It throws InvalidCastException unless
        /// the linked object is a LinkRootViewSpec, and returns the root's content, skipping any
        /// StateApplierContainer.
        /// </summary>
        public ICommBase GetNextToApply()
        {
            m_methodsRun.Add(">GetNextToApply<");
            return ((LinkRootViewSpec)GetLinkedViewSpec(CurrentContext)).GetLinked(CurrentContext);
        }
        public override string GetAnalysisDetail(ICommContext context)
        {
            var builder = new System.Text.StringBuilder();
            // The first line identifies the node by full type, name, control identifier and
            // control type, and the shared detail text follows it.
            builder.AppendFormat(string.Format("{0} {1} {2} {3}\n", FullType, Name, ControlIdentifier, ControlType));
            builder.Append(getAnalysisDetail(context));
            return builder.ToString();
        }
    }
}
