/*
 * Builds a blank form spec whose control is created on first activation. activate runs the build,
 * reset and refresh sequence only while no control proxy exists, then always calls the base
 * activation.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Atoms;
using Microsoft.VisualBasic;
using Welvoro.Comm.Specs;

namespace Welvoro.CoolSim.Specs
{
	public class SensorConnectionEditorViewSpec : FormViewSpec
	{
		private string m_assemblyName = string.Empty;
		private string m_vfdDesc = string.Empty;

		public SensorConnectionEditorViewSpec()
		{
			// Create a blank form
			m_type = Welvoro.Comm.Gui.Interfaces.ControlTypes.Form;
		}

		protected override bool activate(ICommContext context)
		{
			if (this.ControlProxy == null)
			{
				// Build then reset this spec
				InitializeSpec(context, true);
				UpdateSpec(context, true);
				Rebuild(context, true);
				InitializeControl(context, true);

				Reset(context, true);

				// Always refrsh when activating a new control proxy
				RefreshValues(context, true);
			}

			base.activate(context);
			// True is returned whatever the base activation did.
			return true;
		}

	}
}
