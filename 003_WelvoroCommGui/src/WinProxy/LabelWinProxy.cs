/*
 * Chooses the control for a text element from its view spec. Labels under a status strip become a
 * ToolStripLabel, a note whose Kind is "Hint" becomes HintText, other notes become an auto-sized
 * StatusBanner, and everything else becomes an auto-sized Label. Refresh pushes the label text for
 * the current context into whichever control was built; banners also get an icon and a heading.
 * Layout is suspended only for the plain Label and resumed in DoLayout.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class LabelWinProxy : WinFormsProxy
	{
    public override bool HasDocking
    {
      get { return true; }
    }
    public override bool CanHaveLabel
		{
			get { return false; }
    }
		public override bool HasVisible
		{
			get { return true; }
    }
		public override bool HasEnabled
		{
			get { return true; }
    }
		public override bool HasExpanded
		{
			get { return false; }
    }
		public override bool HasChecked
		{
			get { return false; }
    }
		public override bool HasSelected
		{
			get { return false; }
    }
		public override bool HasTextFont
		{
			get { return true; }
    }
		public override bool HasTextColor
		{
			get { return true; }
    }

    protected override void constructControls()
		{
      base.constructControls();


     
      // This check comes first, so any label under a status strip, notes included, becomes a
      // ToolStripLabel.
      if (ViewSpec.Parent is StatusStripViewSpec)
        {
          ToolStripLabel tsl = new ToolStripLabel();
          m_control = tsl;

          return;
        }

      // Kind must equal "Hint" exactly; every other note kind becomes a status banner.
      if (ViewSpec is NoteViewSpec note && note.Kind == "Hint")
      {
        HintText ht = new HintText();
        m_control = ht;
        if (EditorLayout.Applies(ViewSpec))
        {
          EditorLayout.RelayoutOnWidthChange(ht);
        }
      }
      else if (ViewSpec is NoteViewSpec)
      {
        StatusBanner sb = new StatusBanner()
        {
          AutoSize = true
        };
        m_control = sb;

        if (EditorLayout.Applies(ViewSpec))
        {
          EditorLayout.RelayoutOnWidthChange(sb);
        }
      }
      else
      {
        Label lbl = new Label();
        m_suspendId = ControlUtilities.MonitoredSuspendLayout(lbl);
        m_control = lbl;

        lbl.AutoSize = true;
      }
    }

    public override void Refresh()
    {
      base.Refresh();

      if (ViewSpec is LabelViewSpec)
      {
        LabelViewSpec lvs = (LabelViewSpec) ViewSpec;

        if (m_control is HintText ht)
        {
          ht.Text = lvs.GetCurrentLabel(ViewSpec.CurrentContext);
        }
        else if (m_control is StatusBanner sb)
        {
          NoteViewSpec noteRule = (NoteViewSpec) lvs;
          // A Kind that names a MessageIcon value, in any letter case, picks that icon; anything
          // else falls back to Info.
          MessageIcon sev = System.Enum.TryParse(noteRule.Kind, true, out MessageIcon parsed)
            ? parsed : MessageIcon.Info;
          sb.Set(sev, false, noteRule.Heading, lvs.GetCurrentLabel(ViewSpec.CurrentContext));
        }
        else if (ViewSpec.Parent is StatusStripViewSpec)
        {
          ((ToolStripLabel)m_control).Text = lvs.GetCurrentLabel(ViewSpec.CurrentContext);
        }
        else
        {
          ((Label)m_control).Text = lvs.GetCurrentLabel(ViewSpec.CurrentContext);
        }
      }
    }

    public override void DoLayout()
		{
			// Only the plain Label branch suspended layout, so only that control is resumed, with
			// the stored id, before the base layout runs.
			if (m_control is Label)
      {
        ControlUtilities.MonitoredResumeLayout((Label)m_control, m_suspendId);
      }
			base.DoLayout();
		}
  }
}
