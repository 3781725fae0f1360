using System.Xml.Serialization;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;



namespace Welvoro.Comm.Gui.ViewSpecs
{
    #region Public Classes

    public class MultiColumnTreeViewSpec : Welvoro.Comm.Gui.ViewSpecs.TreeViewSpec, ITreeViewSpec
    {

        #region Public Constructors

        public MultiColumnTreeViewSpec()
        {
            m_type = ControlTypes.MultiColumnTreeView;
        }
        #endregion Public Constructors

        #region Protected Methods



        #region BaseMethodOverrides
        #region CommaandHandlingMethods
        #region OtherCommands
        protected override void initializeSpec(ICommContext context)
        {

            base.initializeSpec(context);
        }
#endregion OtherCommands


        /// <summary>
        /// Override unless you are proxy.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }
        #region Events
        #endregion Events      
        #endregion CommaandHandlingMethods

        protected override void child_RemoveChild(ICommBase comm)
        {

        }

        protected override void child_AddChild(ICommBase comm)
        {
        }

        #endregion BaseMethodOverrides

        #endregion Protected Methods
        #region Private Methods

        #endregion Private Methods
    }
    #endregion Public Classes
}
