/*
 * A form view spec that opens the model description form. The constructor marks it as a Form
 * control, and activate loads a new ModelDescription built from the context and reports success.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Specs
{
    public class ModelDescriptionViewSpec : FormViewSpec
    {
        public ModelDescriptionViewSpec()
            : base()
        {
            m_type =     ControlTypes.Form;
        }

        protected override bool activate(ICommContext context)
        {
            // Always returns true once Load has returned.
            new Welvoro.CoolSim.Forms.ModelDescription(context).Load();
            return true;
        }
    }
}
