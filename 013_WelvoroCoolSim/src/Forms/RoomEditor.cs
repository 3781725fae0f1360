/*
 * Room editor dialog built on DirectEditDialog. The constructor creates the model and view for a
 * context and wires them through a Controller, and Load forwards to the model's Load.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    internal class RoomEditor : DirectEditDialog
    {
        public RoomEditorModel Model { set; get; }
        public RoomEditorView View { set; get; }
        
        public RoomEditor(ICommContext context)
        {
            this.Model = new RoomEditorModel(context);
            this.View = new RoomEditorView(context);
            
            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }
        
        public void Load()
        {
            this.Model.Load();
        }      
    }
}
