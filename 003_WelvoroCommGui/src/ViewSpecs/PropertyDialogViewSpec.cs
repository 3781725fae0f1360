/*
 * A StandardFormViewSpec subclass whose refresh and command handling pass straight to the base
 * class. buildSpec only resets its label list to empty before running the base build.
 */
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class PropertyDialogViewSpec : StandardFormViewSpec
    {
        #region Private fields
        private StringViewSpec m_htmlView;
        private List<LabelViewSpec> m_labels;
        #endregion

        #region ViewSpec Overrides
        protected override void buildSpec(ICommContext context)
        {
            // Recreated on every build, so a rebuild starts with no labels.
            m_labels = new List<LabelViewSpec>();

            base.buildSpec(context);
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);
        }
        
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }
        #endregion
    }
}
