/*
 * Server editor form. The constructor creates the model and view for a context and wires them
 * through a Controller, and Load forwards to the model's Load.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public class ServerEditor
    {
        public ServerEditorModel Model { set; get; }
        public ServerEditorView View { set; get; }
        
        public ServerEditor(ICommContext context)
        {
            this.Model = new ServerEditorModel(context);
            this.View = new ServerEditorView(context);
            
            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }
        
        public void Load()
        {
            this.Model.Load();
        }      
    }
}
