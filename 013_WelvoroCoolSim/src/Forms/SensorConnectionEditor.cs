/*
 * Sensor connection editor dialog built on DirectEditDialog. The constructor creates the model and
 * view for the given context and wires them through a Controller, and Load forwards to the model's
 * Load.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public class SensorConnectionEditor : DirectEditDialog
    {
        public SensorConnectionEditorModel Model { set; get; }
        public SensorConnectionEditorView View { set; get; }
        
        public SensorConnectionEditor(ICommContext context)
        {
            this.Model = new SensorConnectionEditorModel(context);
            this.View = new SensorConnectionEditorView(context);
            
            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }
        
        public void Load()
        {
            this.Model.Load();
        }      
    }
}
