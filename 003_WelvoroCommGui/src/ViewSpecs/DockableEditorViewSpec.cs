using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Provides a class to display an Editor in docking container or as embedded editor.
    /// </summary>
    public class DockableEditorViewSpec : DockableDocumentViewSpec
    {
        EditorViewSpec m_editor;

        /// <summary>
        /// Provides a constructor.
        /// </summary>
        public DockableEditorViewSpec()
        {
            m_type = ControlTypes.DockableEditor;
            Width = 500;
            // The embedded editor is created and added as a child during construction, so it
            // exists before any build or activate call.
            m_editor = new EditorViewSpec();
            m_editor.IsEmbedded = true;
            m_editor.Name = "Editor";
            Add(m_editor);
        }

        /// <summary>
        /// Provides an accessor to the editor ViewSpec.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns>Returns a reference to the editor.</returns>
        public EditorViewSpec GetEditor(ICommContext context)
        {
            // The context is not used; this always returns the editor created in the constructor.
            return m_editor;
        }

        /// <summary>
        /// Provides for the activation aspect of the state machine.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <param name="recurse">Specify true to recurse contained items.</param>
        public override void Activate(ICommContext context, bool recurse)
        {
            // Both calls pass false regardless of recurse, so only this spec and the editor are
            // activated and other children are not.
            base.Activate(context, false);
            m_editor.Activate(context, false);
        }

        /// <summary>
        /// Provides for refresh of values.
        /// </summary>
        /// <param name="context">the context</param>
        /// <param name="recurse">Specify whether to recurse.</param>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            base.RefreshValues(context, recurse);
        }
    }
}
