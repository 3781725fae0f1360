/*
 * Routes every lifecycle, event and link call to one child view spec, making it the inner end of a
 * linker pair. GetLinked picks the child at index 0, or the one at index 1 when index 0 is a
 * StateApplierContainer. Each lifecycle override logs a "<Name>" marker in m_methodsRun and then
 * calls the same method on that child. HandleCommandEvent also goes down to the child. RaiseEvent
 * and GetUplink go back through GetLinkedViewSpec, which finds the LinkerViewSpec whose GUID that
 * linker wrote into this object's LinkPath during InitializeSpec.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Takes its linked target from its own children rather than only from a path, so a linker's
    /// calls end here and pass into real content.
    /// </summary>
    public class LinkRootViewSpec : LinkerViewSpec
    {
        /// <summary>
        /// A StateApplierContainer at index 0 sits in front of the content, so the view spec is
        /// expected at index 1. The cast throws InvalidCastException if the chosen child is not an
        /// IViewSpec.
        /// </summary>
        public virtual IViewSpec GetLinked(ICommContext context)
        {
            if (this[0] is StateApplierContainer)
            {
                return (IViewSpec)this[1];
            }
            else
            {
                return (IViewSpec)this[0];
            }
        }

        public override void BuildSpec(ICommContext context, bool recurse)
        {
            // The markers use "<...>" while LinkerViewSpec logs ">...<", so a trace in
            // m_methodsRun shows which end of the link ran each step.
            m_methodsRun.Add("<BuildSpec>");
            GetLinked(context).BuildSpec(context, recurse);
        }

        public override void UpdateSpec(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<UpdateSpec>");
            GetLinked(context).UpdateSpec(context, recurse);
        }

        public override void Rebuild(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<Rebuild>");
            GetLinked(context).Rebuild(context, recurse);
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<InitializeSpec>");
            GetLinked(context).InitializeSpec(context, recurse);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            var linked = GetLinked(args.Context);
            var handler = (IBasicCommandHandler)linked;
            // The handler's EventHandlingDepth is one higher while it handles the event and goes
            // back to its old value when HandleCommandEvent returns.
            ++handler.EventHandlingDepth;
            handler.HandleCommandEvent(sender, args);
            --handler.EventHandlingDepth;

        }

        public override void RaiseEvent(ICommBase sender, CommandEventArgs args)
        {
            // Unlike HandleCommandEvent, this resolves through LinkPath, so after the linker's
            // InitializeSpec the event is raised on the linker, not on the child. The cast throws
            // if that object is not an IBasicCommandHandler.
            var linked = (IBasicCommandHandler)GetLinkedViewSpec(args.Context);
            linked.RaiseEvent(sender, args);
        }

        public override void InitializeControl(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<InitializeControl>");
            GetLinked(context).InitializeControl(context, recurse);
        }

        public override void Activate(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<Activate>");
            GetLinked(context).Activate(context, recurse);

        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<RefreshValues>");
            GetLinked(context).RefreshValues(context, recurse);

        }

        public override void PreLayout(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<PreLayout>");
            GetLinked(context).PreLayout(context, recurse);
        }

        public override void InnerDoLayout(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<InnerDoLayout>");
            GetLinked(context).InnerDoLayout(context, recurse);

        }

        public override void PostLayout(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<PostLayout>");
            GetLinked(context).PostLayout(context, recurse);

        }

        public override void ApplyValues(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<ApplyValues>");
            GetLinked(context).ApplyValues(context, recurse);
        }

        public override void Reset(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<Reset>");
            GetLinked(context).Reset(context, recurse);
        }

        public override void ValidateValues(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<ValidateValues>");
            GetLinked(context).ValidateValues(context, recurse);
        }

        public override void CloseOut(ICommContext context)
        {
            m_methodsRun.Add("<CloseOut>");
            // The close steps use ?. so a null from GetLinked is skipped. The other forwards would
            // throw NullReferenceException in that case.
            GetLinked(context)?.CloseOut(context);
        }
        public override void PrepareForCloseOut(ICommContext context)
        {
            m_methodsRun.Add("<PrepareForCloseOut>");
            GetLinked(context)?.PrepareForCloseOut(context);
        }

        public override void AttachEvents(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<AttachEvents>");
            GetLinked(context).AttachEvents(context, recurse);
        }

        public override void DetachEvents(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<DetachEvents>");
            GetLinked(context).DetachEvents(context, recurse);
        }

        public override void ReadyForUserInput(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<ReadyForUserInput>");
            GetLinked(context).ReadyForUserInput(context, recurse);
        }

        public override void DoIntermediateUpdates(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<DoIntermediateUpdates>");
            GetLinked(context).DoIntermediateUpdates(context, recurse);
        }

        public override void StartBlockOperation(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<StartBlockOperation>");
            GetLinked(context).StartBlockOperation(context, recurse);
        }

        public override void EndBlockOperation(ICommContext context, bool recurse)
        {
            m_methodsRun.Add("<EndBlockOperation>");
            GetLinked(context).EndBlockOperation(context, recurse);
        }

        public override IControlProxy GetUplink(ICommContext context)
        {
            // Asks the linker found by LinkPath for its uplink, which is the control proxy of the
            // linker's parent. The result is null when no linker is found.
            var linked = GetLinkedViewSpec(context);
            return linked?.GetUplink(context);
        }

        public override IControlProxy GetDownlink(ICommContext context)
        {
            // Ends the downlink chain: LinkerViewSpec.GetDownlink delegates here, and the answer
            // is the child's own ControlProxy.
            var linked = GetLinked(context);
            return linked?.ControlProxy;
        }
    }
}
