/*
 * VFD editor form. The constructor creates the model and view for a context and wires them through
 * a Controller, and Load forwards to the model's Load.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public class VFDEditor
    {
        public VFDEditorModel Model { set; get; }
        public VFDEditorView View { set; get; }
        
        public VFDEditor(ICommContext context)
        {
            this.Model = new VFDEditorModel(context);
            this.View = new VFDEditorView(context);
            
            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }
        
        public void Load()
        {
            this.Model.Load();
        }      
    }
}
