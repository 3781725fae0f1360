/*
 * Runs a named method on a data object found from the sending view's data path, building its
 * arguments from comma-separated text. run finds the object through PathComm.FindObject with the
 * sender's DataPath and the event context. doCallMethod then checks the name against the methods
 * CommFactory lists for that object, converts each text part with getArg by its declared parameter
 * type, and passes the list to CommFactory.RunMethod.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionRunCommMethod Class
    /// </summary>
    public class ActionRunCommMethod : ActionGuiCommand {

        /// <summary>
        /// The method name
        /// </summary>
        string m_methodName;
        /// <summary>
        /// Gets or sets the name of the method.
        /// </summary>
        /// <value>The name of the method.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("ActionSetVisible")]
        [Description("The method name to call.")]
        public string MethodName {
            get { return m_methodName; }
            set { m_methodName = value; }
        }

        string m_args;
        /// <summary>
        /// Gets or sets the arguments.
        /// </summary>
        /// <value>The arguments.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("ActionSetVisible")]
        [Description("The args to call.")]
        public string Args {
            get { return m_args; }
            set { m_args = value; }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionRunCommMethod" /> class.
        /// </summary>
        public ActionRunCommMethod() {
            CommandKey = "RunMethod";
        }

        /// <summary>
        /// Matches on the command name alone, with no check of event data or target.
        /// </summary>
        public override bool IsMatch(CommandEventArgs args) {
            return args.CommandName == CommandKey;
        }
        protected override void run(ICommBase sender, CommandEventArgs args) {
            var contextSpec = sender as IViewSpec;
            var comm = PathComm.FindObject(contextSpec.DataPath, args.Context);
            doCallMethod(contextSpec, comm, this.MethodName, this.Args, args.Context);
        }
        protected virtual object doCallMethod(IViewSpec parentSpec, ICommBase comm, string methodName, string args, Welvoro.Comm.Context.ICommContext context) {
            var methods = CommFactory.GetAvailableMethodsForComm(comm);
            bool isFound = false;
            // The available methods come as a map whose values are name lists; the method counts
            // as found if any list contains the name, whatever its key.
            foreach(var key in methods.Keys) {
                if(methods[key].Contains(methodName) ) {
                    isFound = true;
                    break;
                }
            }
            // An unlisted name returns a bare new object and invokes nothing.
            if(!isFound) {
                return new object();
            }
            var argsinfo = CommFactory.GetAvailableMethodArgsForComm(comm,methodName);
            var argparts = args.SplitByComma();
            var methodArgs = new List<object>();
            // One argument is built per declared parameter: extra text parts are ignored and
            // missing ones become a bare object, so three parameters with Args "5,abc" give a new
            // object() in the third slot.
            for (int i = 0; i < argsinfo.Count; i++) {
                if(argparts.Count <= i) {
                    methodArgs.Add(new object());
                }
                else {
                    methodArgs.Add(getArg(argsinfo[i], argparts[i]));
                }
            }
            
            return CommFactory.RunMethod(comm, methodName, methodArgs);
        }
        /// <summary>
        /// An IReporter parameter ignores the text and takes the current session's reporter. Empty
        /// text for any non-string type gives null, strings pass through unchanged, numbers use
        /// their Parse methods, bool uses ParseStringToBool, and any other type gets a bare object.
        /// </summary>
        protected virtual object getArg(CBPair<Type, string> argInfo, string value) {
            var type = argInfo.First;
            if (type == typeof(IReporter)) {
                return ApplicationManager.Instance.CurrentApplication.Session.Reporter;
            }
            if(type != typeof(string) && string.IsNullOrEmpty(value)) {
                return null;
            }
            if(type == typeof(string)) {
                return value;
            }
            if (type == typeof(int)) {
                return int.Parse(value);
            }
            if (type == typeof(long)) {
                return long.Parse(value);
            }
            if (type == typeof(double)) {
                return double.Parse(value);
            }
            if (type == typeof(float)) {
                return float.Parse(value);
            }
            if (type == typeof(bool)) {
                return value.ParseStringToBool();
            }
            return new object();
        }
    }
}
