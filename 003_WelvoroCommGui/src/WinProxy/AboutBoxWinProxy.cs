/*
 * Wraps an AboutBox form as a proxy that is built hidden and shown only when activated.
 * constructControls stores the new form in m_control, initializeControls does nothing, and
 * ActivateElement fills the form and then runs it as a modal dialog. When the view spec is an
 * AboutDialogViewSpec, activation first picks the loaded assembly whose full name matches the
 * spec, loads a logo from the application's resources if a resource id is set, and sets the
 * description before refreshing the texts.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecGroups;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class AboutBoxWinProxy : FormWinProxy
    {
        public override bool CanHaveLabel { get { return false; } }

        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }

        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        protected override void constructControls()
        {
            AboutBox box = new AboutBox();
            // Kept hidden at construction so nothing appears until ActivateElement calls
            // ShowDialog.
            box.Visible = false;

            m_control = box;
        }

        protected override void initializeControls()
        {
        }

        public override bool ActivateElement()
        {
            if (m_control is AboutBox)
            {
                if (ViewSpec is AboutDialogViewSpec)
                {
                    AboutDialogViewSpec aboutSpec = (AboutDialogViewSpec)ViewSpec;
                    if (!string.IsNullOrEmpty(aboutSpec.AssemblyName))
                    {
                        foreach (var asm in CommFactory.GetAssemblies())
                        {
                            // Only an exact FullName match is used, and the first match ends the
                            // search; with no match SetMainAssembly is not called.
                            if (asm.FullName == aboutSpec.AssemblyName)
                            {
                                ((AboutBox)m_control).SetMainAssembly(asm);
                                break;
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(ViewSpec.ResourceId))
                    {
                        ((AboutBox)m_control).SetLogo(aboutSpec.CurrentContext.CurrentApplication.GetResourceAsImage(ViewSpec.ResourceId));
                    }

                    ((AboutBox)m_control).SetDescription(aboutSpec.AboutDescription);
                    ((AboutBox)m_control).UpdateTexts();
                }

                ((AboutBox)m_control).InitForm();

                ((AboutBox)m_control).ShowDialog();
            }

            // Returns true whether or not m_control was an AboutBox; when it was, ShowDialog
            // blocks until the dialog is closed.
            return true;
        }
    }
}
