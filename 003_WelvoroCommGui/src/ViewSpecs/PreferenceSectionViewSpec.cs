/*
 * Provides a bordered sub-panel inside a preference page that records the preference group path of
 * its settings.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class PreferenceSectionViewSpec : LineGroupViewSpec
	{
		private string m_groupPath = null;

		[StateProperty(FieldTypes.Text)]
		public string PreferenceGroupPath
		{
			get { return m_groupPath; }
			set { m_groupPath = value; }
		}

		public PreferenceSectionViewSpec()
		{
			ShowBorder = true;
		}
	}
}
