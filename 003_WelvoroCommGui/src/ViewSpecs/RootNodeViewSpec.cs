using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// The root of the view tree, which also handles its own events.
    /// </summary>
    public class RootNodeViewSpec : NodeViewSpec
    {
        public RootNodeViewSpec()
        {
            m_type = ControlTypes.RootContainer;
        }

        /// <summary>
        /// This method initializes the spec by attaching handlers as necessary.
        /// </summary>
        [LaunchableMethod("RootSpec")]
        public override void InitializeSpec(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            initializeSpec(context);
            // Initialization goes straight to the SpecBase version, then the root is put in its
            // spec system's handler cache, and then the base initializes all children no matter
            // what recurse is (registering the root with the spec system). The root is not put in
            // its own handler list, where every event not targeted would reach it again without end.
            if (SpecSystem != null)
            {
                SpecSystem.AddEventHandlerToCache(this);
            }

            base.InitializeSpec(context, true);
        }
    }
}
