/*
 * Opens the sensor connection form for the object at the action's DataPath. It derives from
 * ActionOpenEditor and sets editor flags in its constructor, but its doAction does not call the
 * base implementation. Instead, it hands the object to SensorConnectionEditor through the context.
 */
using Welvoro.CoolSim.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;

namespace Welvoro.CoolSim.Actions
{
    class ActionOpenSensorConnectionEditor : ActionOpenEditor
    {
        public ActionOpenSensorConnectionEditor() : base()
        {
            this.m_canEditorAddToLibrary = false;
            this.m_canApply = false;
            this.m_canReset = false;
            this.m_showName = false;
            this.m_cannotBeDocked = true;
            this.m_isModal = true;
            this.Name = "SensorConnectionEditor";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            this.doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            var rootDoc = args.Context.CurrentRootDocument;
            var obj = args.Context.CurrentDocument.FindObject<ICommBase>(this.DataPath, this.CurrentContext);
            // The object is placed in the context under "SelectedCRAC" before the editor is
            // constructed with that same context.
            args.Context.AddDataItem("SelectedCRAC", obj);
            SensorConnectionEditor sensorEditor = new SensorConnectionEditor(args.Context);
            sensorEditor.Load();
        }
    }
}
