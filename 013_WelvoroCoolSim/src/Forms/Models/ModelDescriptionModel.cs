/*
 * Moves the model description between the document and its dialog. Load reads the description and
 * sends UpdateAndShowDialog. The view's UpdateInformation command writes it back and is answered
 * with Refresh. Load sets m_app and m_doc, which updateInformation reads, so Load must run before
 * any command; otherwise the resulting NullReferenceException is reported through the "Messages"
 * library.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;

namespace Welvoro.CoolSim.Forms.Models
{
    public class ModelDescriptionModel : ModelBase
    {
        private string m_modelDesc;

        protected CoolSimApplication m_app;
        protected ICommContext m_context;
        protected CoolSimPackage m_package;
        protected CoolSimDoc m_doc;

        public ModelDescriptionModel(ICommContext context) 
            : base(context)
        {

        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                if (args.CommandName == "UpdateInformation")
                {
                    updateInformation(args.Data);
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        public override void Load()
        {
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_doc = (CoolSimDoc)m_app.Session.CurrentContext.CurrentRootDocument;
            // Convert.ToString turns a null value into an empty string, so the dialog always
            // receives a string.
            m_modelDesc = Convert.ToString(m_doc.ModelDescription.Value);

            Dictionary<string, object> data = new Dictionary<string, object>();
            data.Add("ModelDescription", m_modelDesc);

            CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog",
                                                            data);
            FireModelPropertyChanged(this, args);
        }

        // Update our Project from the UI
        private void updateInformation(Dictionary<string, object> data)
        {
            object dataContent;

            // A missing key or a non-string value leaves the document untouched, but Refresh is
            // still sent with the data as received.
            if (data.TryGetValue("ModelDescription", out dataContent))
            {
                var content = dataContent as string;
                if (content != null)
                {
                    // Update Project contents
                    bool changed = (content != Convert.ToString(m_doc.ModelDescription.Value));
                    m_doc.ModelDescription.Value = content;
                    if (changed && m_app.Session.CurrentContext.CurrentPackage != null)
                    {
                        m_app.Session.CurrentContext.CurrentPackage.IsModified = true;
                    }
                }
            }

            CommandEventArgs args = CreateCommandEventArgs("Refresh", data);
            FireModelPropertyChanged(this, args);
        }
    }
}
