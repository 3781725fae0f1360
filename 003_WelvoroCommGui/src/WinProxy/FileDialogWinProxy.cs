/*
 * Maps a FileDialogViewSpec's DialogType to one WinForms dialog: an open-file dialog for OpenFile
 * and ImportFile, a save-file dialog for SaveFile and ExportFile, and a folder browser for
 * OpenFolder. Title and filter are copied from the spec at initialization and again on each
 * refresh. ActivateElement shows the dialog modally and writes the user's choice back into the
 * spec: file name, chosen extension or folder path. FileWinProxy only delegates to its base class.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class FileDialogWinProxy : WinFormsProxy
    {
        /// <summary>
        /// At most one of these three dialogs is created, and it is also stored as m_control.
        /// </summary>
        private OpenFileDialog      m_ofd;
        private SaveFileDialog      m_sfd;
        private FolderBrowserDialog m_fbd;

        public override bool CanHaveLabel => true;

        // IVisibleControlProxy
        // IEnableControlProxy
        public override bool HasVisible => true;
        public override bool HasEnabled => true;

        // IToggleControlProxy
        public override bool HasExpanded => false;
        public override bool HasChecked => true;

        // IListControlProxy
        public override bool HasSelected => false;

        // ITextControlProxy
        public override bool HasTextFont => true;
        public override bool HasTextColor => true;

        // .ctor

        protected override void constructControls()
        {
            if (ViewSpec is FileDialogViewSpec)
            {
                FileDialogViewSpec vs = (FileDialogViewSpec)ViewSpec;
                // m_control is set before base.constructControls runs; a DialogType outside these
                // cases leaves all three dialogs null.
                if (vs.DialogType == FileDialogType.OpenFile || vs.DialogType == FileDialogType.ImportFile)
                {
                    m_ofd = new OpenFileDialog();
                    m_control = m_ofd;
                }
                else if (vs.DialogType == FileDialogType.SaveFile || vs.DialogType == FileDialogType.ExportFile)
                {
                    m_sfd = new SaveFileDialog();
                    m_control = m_sfd;
                }
                else if (vs.DialogType == FileDialogType.OpenFolder)
                {
                    m_fbd = new FolderBrowserDialog();
                    m_control = m_fbd;
                }
            }
            base.constructControls();
        }

        protected override void initializeControls()
        {
            if (ViewSpec is FileDialogViewSpec)
            {
                FileDialogViewSpec vs = (FileDialogViewSpec)ViewSpec;

                // The folder browser gets no title or filter here.
                if (vs.DialogType == FileDialogType.OpenFile || vs.DialogType == FileDialogType.ImportFile)
                {
                    m_ofd.Title = dialogTitle(vs);
                    m_ofd.Filter = vs.Filter;
                }
                else if (vs.DialogType == FileDialogType.SaveFile || vs.DialogType == FileDialogType.ExportFile)
                {
                    m_sfd.Title = dialogTitle(vs);
                    m_sfd.Filter = vs.Filter;
                }
            }
        }
        
        public override void Add(IControlProxy child)
        {
            base.Add(child);
        }

        // IDialogControlProxy
        public override bool ActivateElement()
        {
            if (ViewSpec is FileDialogViewSpec)
            {
                FileDialogViewSpec vs = (FileDialogViewSpec)ViewSpec;

                if (m_control is OpenFileDialog)
                {
                    OpenFileDialog ofd = (OpenFileDialog)m_control;
                    // Returns true after the user confirms with OK; a cancelled open-file dialog
                    // returns false and leaves vs.FileName unchanged.
                    if (ofd.ShowDialog() == DialogResult.OK && vs != null)
                    {
                        // ImportFile also uses an open dialog, so its chosen name is written back
                        // here as well.
                        if (vs.DialogType == FileDialogType.OpenFile || vs.DialogType == FileDialogType.ImportFile)
                        {
                            vs.FileName = ofd.FileName;
                        }
                        else if (vs.DialogType == FileDialogType.OpenFolder)
                        {
                            // Do Nothing!
                        }
                        else
                        {
                            return false;
                        }

                        return true;
                    }
                }
                else if (m_control is SaveFileDialog)
                {
                    SaveFileDialog sfd = (SaveFileDialog)m_control;
                    if (sfd.ShowDialog() == DialogResult.OK && sfd != null)
                    {
                        if (vs.DialogType == FileDialogType.SaveFile ||
                            vs.DialogType == FileDialogType.ExportFile)
                        {
                            vs.FileName = sfd.FileName;

                            // FilterIndex is 1-based, and the filter alternates description and
                            // pattern. For "Text|*.txt|All|*.*" with FilterIndex 2, index is 1,
                            // the four entries satisfy 4 > 2, and ChosenExt becomes list[3],
                            // "*.*".
                            int index = sfd.FilterIndex - 1;
                            List<string> list = StringUtilities.SplitByChar(sfd.Filter, '|');
                            if (list.Count > index * 2)
                            {
                                vs.ChosenExt = list[index * 2 + 1];
                            }

                            return true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else
                    {
                        // A cancelled save clears the spec's file name, so callers see an empty
                        // name after a cancel.
                        vs.FileName = String.Empty;
                    }
                }
                else if (m_control is FolderBrowserDialog)
                {
                    FolderBrowserDialog fbd = (FolderBrowserDialog)m_control;
                    if (fbd.ShowDialog() == DialogResult.OK && fbd != null)
                    {
                        if (vs.DialogType == FileDialogType.OpenFolder)
                        {
                            // Only an OK on a folder dialog whose spec is OpenFolder stores the
                            // path and returns true.
                            vs.FolderPath = fbd.SelectedPath;
                            return true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                }
            }
            // Reached on cancel and for any control that is not one of the three dialogs.
            return false;
        }

        public override void Refresh()
        {
            // Only file dialog specs are refreshed; the folder browser is not updated here.
            if (!(ViewSpec is FileDialogViewSpec))
            {
                return;
            }

            FileDialogViewSpec vs = (FileDialogViewSpec)ViewSpec;

            if (m_control is OpenFileDialog)
            {
                OpenFileDialog ofd = (OpenFileDialog)m_control;

                ofd.Title = dialogTitle(vs);
                m_control = ofd;

                ofd.Filter = vs.Filter;

                // The file name is copied only when the spec has one, so an empty spec name leaves
                // the dialog's current name in place.
                if (!String.IsNullOrEmpty(vs.FileName))
                {
                    ofd.FileName = vs.FileName;
                }
            }
            else if (m_control is SaveFileDialog)
            {
                SaveFileDialog sfd = (SaveFileDialog)m_control;

                sfd.Title = dialogTitle(vs);
                m_control = sfd;

                sfd.Filter = vs.Filter;

                if (!String.IsNullOrEmpty(vs.FileName))
                {
                    sfd.FileName = vs.FileName;
                }
            }
        }

        /// <summary>
        /// Uses the label as the title, or the spec's Name when the label is null or empty.
        /// </summary>
        private static string dialogTitle(FileDialogViewSpec spec)
        {
            if (!String.IsNullOrEmpty(spec.Label))
            {
                return spec.Label;
            }
            else
            {
                return spec.Name;
            }
        }
    }

    /// <summary>
    /// Each override here only calls the TextBoxAndButtonWinProxy implementation and adds no
    /// behaviour of its own.
    /// </summary>
    public class FileWinProxy : TextBoxAndButtonWinProxy
    {
        // .ctor

        protected override void constructControls()
        {
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();
        }

        protected override void onButtonPress()
        {
            base.onButtonPress();
        }

        public override bool ActivateElement()
        {
            return base.ActivateElement();
        }

        public override void Reset()
        {
            base.Reset();
        }

        public override void Refresh()
        {
            base.Refresh();
        }
    }
}
