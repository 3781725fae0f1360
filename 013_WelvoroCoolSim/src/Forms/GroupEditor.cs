namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    /// <summary>
    /// Pairs the group editor model and view for the group in "Component"; Load drives the view.
    /// </summary>
    public class GroupEditor
    {
        public GroupEditorModel Model { set; get; }
        public GroupEditorView View { set; get; }

        public GroupEditor(ICommContext context)
        {
            this.Model = new GroupEditorModel(context);
            this.View = new GroupEditorView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
