using System.Windows;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

using Welvoro.CoolSim;
using Welvoro.CoolSim.Actions;

namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionUpdateLineConnection
    // ----------------------------------------------------------------------------------------
    //
    public class ActionUpdateLineConnection : ActionGuiCommand
    {
        // --------------------------------------------------
        //   Fields
        // --------------------------------------------------
        #region Fields
        private GraphicsViewportViewSpec m_graphicsViewport;
        #endregion

        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public ActionUpdateLineConnection() : base()
        {
            m_commandKey = "UpdateLineConnection";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            // Get graphicsViewport
            var graphicsViewportData = args.Context.GetDataItem("GraphicsViewPort");
            // The data item is used only when it is a GraphicsViewportViewSpec; the null check is
            // covered by the type test.
            if (graphicsViewportData != null && graphicsViewportData is GraphicsViewportViewSpec)
            {
                m_graphicsViewport = graphicsViewportData as GraphicsViewportViewSpec;
            }
            // This assignment runs in every case, so the field always ends up holding a new empty
            // viewport spec.
            m_graphicsViewport = new GraphicsViewportViewSpec();

            // Empty ids are passed because doAction reads the document from the context, not from
            // an object id.
            doAction(string.Empty, string.Empty, caller, args);
        }
        #endregion


        // --------------------
        //   ActionUpdateLineConnection:doAction
        //
        //!!! Since we are not using the object identifier to find the 
        //    model here there is no need to find the actual object that
        //    this action is registered for, therefore we will save some 
        //    search resources and not even do the find.
        // --------------------
        #region ActionUpdateLineConnection:doAction
        // ----------------------------------------
        //   doAction
        // ----------------------------------------
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            CoolSimApplication application = (CoolSimApplication)args.Context.CurrentApplication;
            // The document comes from this command's own CurrentContext, while the application
            // comes from args.Context.
            IRootDocumentComm document = CurrentContext.CurrentRootDocument;
            document.GetSelections("Graphics", CurrentContext);
            // Selections are read before they are removed; the returned value is not kept.
            document.RemoveSelections("Graphics", CurrentContext);
            // The cast needs the root document to be a CoolSimDoc, or it throws
            // InvalidCastException.
            var ct = ((CoolSimDoc)application.CurrentContext.CurrentRootDocument).GetRoom().GetAllGeometryChildren(args.Context);

        }
        #endregion
    }
}
