/*
 * Declares an action with an empty constructor that adds nothing to ActionPathPropertyApply.
 */
namespace Welvoro.Comm.Gui.Actions {
    public class ActionRunExecutor : ActionPathPropertyApply {


        public ActionRunExecutor() {
        }




    }
}
