/*
 * A node that holds the file dialog specs and commands for opening and saving a package, along
 * with import slots. The constructor builds open and save FileDialogViewSpecs and OpenCommand and
 * SaveCommand instances, and adds each one to the node under a fixed name. Each property setter
 * adds the new value as a child before storing it in the matching field, so the object a getter
 * returns is also a child of this node. RunOpenDialog and RunSaveDialog play whichever dialog spec
 * is current, using the node's CurrentContext.
 */
using System.Diagnostics.CodeAnalysis;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>A Node with Open and Save file dialogs.</summary>
    public class PackageViewSpec : NodeViewSpec, IPackageViewSpec
    {
        #region Fields

        private IGuiSpec      m_openSpec      = null;
        private ICommandBase  m_openCommand   = null;

        private IGuiSpec      m_saveSpec      = null;
        private ICommandBase  m_saveCommand   = null;

        /// <summary>
        /// Unlike open and save, the import spec and command start as null and are set only through
        /// ImportSpec and ImportCommand.
        /// </summary>
        private IGuiSpec      m_importSpec    = null;
        private ICommandBase  m_importCommand = null;

        private IGuiSpec      m_exportSpec    = null;
        private ICommandBase  m_exportCommand = null;
        #endregion

        #region Properties

        public IGuiSpec SaveSpec
        {
            get { return m_saveSpec; }

            // The value is added as a child before the field is set. Replacing the spec this way
            // adds the new one, but nothing here removes the old one.
            set
            {
                Add(value);
                m_saveSpec = value;
            }
        }

        public IGuiSpec OpenSpec
        {
            get { return m_openSpec; }

            set
            {
                Add(value);
                m_openSpec = value;
            }
        }

        public IGuiSpec ImportSpec
        {
            get { return m_importSpec; }

            set
            {
                Add(value);
                m_importSpec = value;
            }
        }

        public ICommandBase SaveCommand
        {
            get { return m_saveCommand; }

            set
            {
                Add(value);
                m_saveCommand = value;
            }
        }

        public ICommandBase OpenCommand
        {
            get { return m_openCommand; }

            set
            {
                Add(value);
                m_openCommand = value;
                // OpenCommand is the only setter that also stores the command under the
                // "OpenCommand" key, the same key the constructor uses.
                this["OpenCommand"] = m_openCommand;
            }
        }

        public ICommandBase ImportCommand
        {
            get { return m_importCommand; }

            set
            {
                Add(value);
                m_importCommand = value;
            }
        }

        #endregion

        #region constructor

        public PackageViewSpec()
        {
            m_openSpec = new FileDialogViewSpec {DialogType = FileDialogType.OpenFile};
            Add("OpenDialog", m_openSpec);

            // The assignment inside the call stores the new command in m_openCommand and registers
            // it under "OpenCommand" in one step.
            Add("OpenCommand", m_openCommand = new OpenCommand());


            m_saveSpec = new FileDialogViewSpec { DialogType = FileDialogType.SaveFile };
            Add("SaveDialog", m_saveSpec);

            Add("SaveCommand", m_saveCommand = new SaveCommand());
        }

        #endregion

        #region Public Members

        /// <summary>
        /// This does nothing when OpenSpec is null. Otherwise it plays the spec in the current
        /// context, passing false as the second argument.
        /// </summary>
        public void RunOpenDialog()
        {
            if ( OpenSpec != null )
                OpenSpec.Play(this.CurrentContext, false);
        }

        public void RunSaveDialog()
        {
            if ( SaveSpec != null )
                SaveSpec.Play(this.CurrentContext, false);
        }

        #endregion //Public Members

        #region Internal Members

        #endregion //Internal Members

        #region Private Members

        #endregion // Private Members
    }
}
