/*
 * Sensor editor dialog built on DirectEditDialog that uses the newer sensor editor model and view.
 * Invalidate refreshes the model's data and brings focus back to the view, and CloseOut closes the
 * view.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;
    
    internal class SensorEditor : DirectEditDialog
    {
        public SensorEditorNewModel Model { set; get; }
        public SensorEditorNewView View { set; get; }
        
        public SensorEditor(ICommContext context)
        {
            this.Model = new SensorEditorNewModel(context);
            this.View = new SensorEditorNewView(context);
            
            new Controllers.Controller(this.Model, this.View).AttachEvents();

            // Subscribed after the wiring so that the dialog system drops this instance when the
            // view closes. Unlike in RunStatusReport, View keeps its reference afterwards.
            this.View.OnViewClosed += this.view_OnViewClosed;
        }
        
        public void Load()
        {
            this.Model.Load();
        }

        public override void Invalidate()
        {
            this.Model.RefreshData();
            this.View.Focus();
        }

        public override void CloseOut(ICommContext context)
        {
            this.View.Close();
        }

        /// <summary>
        /// Handles the OnViewClosed event of the View comm.
        /// </summary>
        private void view_OnViewClosed()
        {
            //remove it from the DialogSystem, since it is the owner of this instance...
            this.RemoveFromDialogSystem(this, this.Model.Context);
        }
    }        
}
