/*
 * Base for commands that hand a geometry document to a long-running graphics request and clean up
 * when it finishes. run finds the document, registers the command as an event handler on its
 * ISpecSystem parent, starts a long operation, pushes a reporter and raises the event.
 * HandleCommandEvent undoes each of these when an EndGeometryRequest event carrying the matching
 * document id arrives. The package's modified flag is saved at the start and reset at the end, so
 * the request on its own does not leave the package marked modified.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public abstract class GraphicsCommand : ModelCommand, ICommandHandler, IBasicCommandHandler
    {
        /// <summary>
        /// Holds IsModified of the document's package as it was captured in run, before the
        /// request.
        /// </summary>
        private bool m_wasModified;
        private String m_graphicsDoc;

        [StateProperty(FieldTypes.Text), CategoryAttribute("GraphicsCommand"), DescriptionAttribute("")]
        public virtual String GraphicsDocument
        {
            get { return m_graphicsDoc; }
            set { m_graphicsDoc = value; }
        }

        public GraphicsCommand()
        {
            CommandKey = "GraphicsCommand";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {

            IGeometryDocument geomDoc = null;
            if (!String.IsNullOrEmpty(GraphicsDocument))
            {
                // Lookup order is the GraphicsDocument path first; a ResultData path overrides it
                // only if it resolves to a geometry document. args.Data is used only when both of
                // these left the document null.
                geomDoc = (IGeometryDocument)PathComm.FindObject(GraphicsDocument, args.Context);
            }
            if (!String.IsNullOrEmpty(ResultData))
            {
                ICommBase tempComm = PathComm.FindObject(ResultData, args.Context);
                if (tempComm is IGeometryDocument)
                    geomDoc = (IGeometryDocument)tempComm;
            }
            if (geomDoc == null && args.Data.ContainsKey("GraphicsDocument"))
            {
                geomDoc = (IGeometryDocument)args.Data["GraphicsDocument"];
            }

            // Without a document, run neither registers nor raises anything.
            if (geomDoc != null)
            {
                ISpecSystem spec = this.GetCommParent<ISpecSystem>();
                if (spec != null)
                {
                    spec.AddEventHandler(this);
                    spec.AddEventHandlerToCache(this);
                }
                // From here on, GraphicsDocument holds the document's GUID, which
                // HandleCommandEvent compares with the Id of the end event.
                m_graphicsDoc = geomDoc.GUID;
                // Registers this command's GUID under Graphics.EndGeometryRequest.
                args.Context.CurrentApplication.GetDataSystem(args.Context).AddDataItem("Graphics.EndGeometryRequest", "GraphicsCommand", this.GUID, args.Context);
                if (geomDoc != null && geomDoc.Parent is IPackageComm)
                {
                    m_wasModified = ((IPackageComm)geomDoc.Parent).IsModified;
                }
                this.fireStartLongOperationEvent(args.Context);
                this.PushReporter(args.Context);
                this.RaiseEvent(this, args.Context);
            }
        }
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "EndGeometryRequest")
            {
                // Events whose Id differs from the stored GUID are ignored.
                if (this.GraphicsDocument == (String)args.Data["Id"])
                {
                    IGeometryDocument geomDoc = (IGeometryDocument)GuidComm.GetComm(GraphicsDocument, args.Context);
                    this.PopReporter(args.Context);
                    this.fireEndLongOperationEvent(args.Context);
                    ISpecSystem spec = this.GetCommParent<ISpecSystem>();
                    if (spec != null)
                    {
                        spec.RemoveEventHandler(this);
                        spec.RemoveEventHandlerFromCache(this);
                    }

                    // Resets the flag only if it was clear before run. For example, an unmodified
                    // package that the geometry work marked modified goes back to unmodified,
                    // while a package that was already modified stays modified.
                    if (geomDoc != null && !m_wasModified && geomDoc.Parent is IPackageComm)
                        ((IPackageComm)geomDoc.Parent).IsModified = false;
                }
            }
        }
    }
}
