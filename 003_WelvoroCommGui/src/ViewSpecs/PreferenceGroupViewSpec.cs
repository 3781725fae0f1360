/*
 * Provides one page of the preference dialog: a borderless view that fills its parent, does not
 * scroll and records its preference group path. Its own activate does nothing and returns true, so
 * the base activation runs only through DoActivation, which the dialog calls for the selected
 * page.
 */
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class PreferenceGroupViewSpec : LineGroupViewSpec
    {
		#region Members
		private string m_groupPath = null;
		#endregion Members

        #region Properties

		[StateProperty(FieldTypes.Text)]
		public string PreferenceGroupPath
		{
			get { return m_groupPath; }
			set { m_groupPath = value; }
		}

		#endregion Properties

		#region ctors & dtors

		public PreferenceGroupViewSpec()
		{
			m_type = ControlTypes.PreferenceGroup;
			ShowBorder = false;

			ScrollType = ScrollTypes.None;
			AutoScroll = false;

			Dock = AlignmentTypes.DockFill;
		}
		#endregion ctors & dtors

		public void DoActivation(ICommContext context)
		{
			// Makes the base activation available to PreferenceDialogViewSpec,
			// which calls it for the group at the selected index.
			base.activate(context);
		}

		protected override bool activate(ICommContext context)
		{
			return true;
		}
    }
}
