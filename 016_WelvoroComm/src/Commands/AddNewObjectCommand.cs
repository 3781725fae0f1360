/*
 * Three model commands that act on comms named in the command's data. AddNewObjectCommand builds a
 * comm of a given type through CommFactory and can name it. It inserts the comm into a container
 * found by path and returns the new item's path as ResultData. AddPropertyChanged subscribes to
 * PropertyChange on comms found by DataPath, and by default on all their descendants, and re-sends
 * each change as a "PropertyChange" command event through the session. ApplyStateCommand sets the
 * State of a comm found by an XPath in the current document.
 */
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;


namespace Welvoro.Comm.Commands
{
    /// <summary>
    /// Its settings come from its state properties unless the command's data overrides them in run.
    /// </summary>
    public class AddNewObjectCommand : ModelCommand
    {
        string m_objectType = null;
        string m_objectName = null;
        string m_objectParentPath = null;
        /// <summary>
        /// -1 is the position given to the container's Add when neither the property nor the
        /// command data supplies one.
        /// </summary>
        int m_objectPos = -1;

        [StateProperty(FieldTypes.String255), Category("ActionsStateApplier"), Description("")]
        public virtual int NewObjectPosition
        {
            get { return m_objectPos; }
            set { m_objectPos = value; }
        }

        [StateProperty(FieldTypes.String255), Category("ActionsStateApplier"), Description("")]
        public virtual string NewObjectType
        {
            get { return m_objectType; }
            set { m_objectType = value; }
        }

        [StateProperty(FieldTypes.String255), Category("ActionsStateApplier"), Description("Name of the new object")]
        public virtual string NewObjectName
        {
            get { return m_objectName; }
            set { m_objectName = value; }
        }

        [StateProperty(FieldTypes.String255), Category("ActionsStateApplier"), Description("")]
        public virtual string NewObjectParentPath
        {
            get { return m_objectParentPath; }
            set { m_objectParentPath = value; }
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            string type = NewObjectType;
            string name = NewObjectName;
            string path = NewObjectParentPath;
            int pos = NewObjectPosition;

            Dictionary<string, object> info = args.Data;
            // Data keys override the properties only when NewObjectType is present. A data packet
            // with only a name, path or position leaves all four property values in use.
            if (info.ContainsKey("NewObjectType"))
            {
                type = (string)info["NewObjectType"];
                if (info.ContainsKey("NewObjectParentPath"))
                {
                    path = (string)info["NewObjectParentPath"];
                }

                if (info.ContainsKey("NewObjectName"))
                {
                    name = (string)info["NewObjectName"];
                }
                if (info.ContainsKey("NewObjectPosition"))
                {
                    // The stored value must be a boxed int; unboxing any other numeric type throws
                    // InvalidCastException.
                    pos = (int)args.Data["NewObjectPosition"];
                }
            }

            // Without a type nothing is created and ResultData is left as it was.
            if (string.IsNullOrEmpty(type))
            {
                return;
            }

            // When the factory returns null for the type, the command stops without a result.
            ICommBase newItem = CommFactory.GetComm(type);
            if (newItem == null)
            {
                return;
            }

            if (string.IsNullOrEmpty(name) == false)
            {
                newItem.Name = name;
            }

            // If there is no parent path, or no container is found at it, the new comm is built
            // but never attached, and ResultData is left unchanged.
            if (string.IsNullOrEmpty(path) == false)
            {
                IContainerComm cont = this.FindObject<IContainerComm>(path, args.Context);
                if (cont != null)
                {
                    cont.Add(newItem, pos);
                    // ResultData is set only here, from the item's GUID path taken after it has
                    // been added.
                    this.ResultData = new GuidPath(newItem).GetPathFromLastGuid();
                }
            }
        }
    }

    /// <summary>
    /// Re-broadcasts property changes of the comms found by DataPath as "PropertyChange" command
    /// events.
    /// </summary>
    public class AddPropertyChanged : ModelCommand
    {
        bool m_recurse = false;
        [StateProperty(FieldTypes.Boolean), Category("ModelCommand"), Description("The paths to the comms.")]
        public bool RecurseChildren
        {
            get 
            { 
                return m_recurse; 
            }
            set 
            { 
                m_recurse = value;
            }
        }

        
        /// <summary>
        /// While true, PropertyHasChanged sends nothing. The constructor sets it and run clears it.
        /// </summary>
        bool m_pauseEvents = false;
        public bool IsPaused
        {
            get { return m_pauseEvents; }
            set { m_pauseEvents = value; }
        }

        /// <summary>
        /// Context captured by run for outgoing events. While it is null, the handler falls back to
        /// the current application's context.
        /// </summary>
        ICommContext m_context;

        public AddPropertyChanged()
        {
            m_recurse = true;
            m_pauseEvents = true;
            this.m_commandKey = "AddPropertyChange";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            m_context = args.Context;
            // Unpausing comes before the lookup, so handlers attached earlier through AddHandler
            // start reporting even if DataPath finds nothing.
            m_pauseEvents = false;
            List<ICommBase> commsToAddTo = null;
            if (string.IsNullOrEmpty(this.DataPath) == false)
            {
                commsToAddTo = PathComm.FindObjects(this.DataPath, args.Context);
            }
            if (commsToAddTo == null)
            {
                return;
            }

            foreach (ICommBase curr in commsToAddTo)
            {
                AddHandler(curr);
                // With RecurseChildren set, the children list requested with true is subscribed as
                // well as the container itself.
                if (curr is IContainerComm && this.RecurseChildren == true)
                {
                    List<ICommBase> subCommList = ((IContainerComm)curr).GetCommChildren<ICommBase>(true);
                    foreach (ICommBase comm in subCommList)
                    {
                        AddHandler(comm);
                    }
                }
            }
        }

        /// <summary>
        /// Subscriptions are only added here, never removed. A repeated run over the same comms
        /// subscribes again, and each change is then sent once per subscription.
        /// </summary>
        public virtual void AddHandler(ICommBase comm)
        {
            comm.PropertyChange += PropertyHasChanged;
        }

        /// <summary>
        /// Packs the old and new values, the property name and the comm's name path. It sends them
        /// as a "PropertyChange" command aimed at the comm's GUID path, through the session of the
        /// context in use.
        /// </summary>
        protected void PropertyHasChanged(ICommBase comm, string name, object oldValue, object newValue)
        {
            if (!m_pauseEvents)
            {
                Dictionary<string, object> returnInfo = new Dictionary<string, object>();
                returnInfo["OldValue"] = oldValue;
                returnInfo["NewValue"] = newValue;
                returnInfo["Name"] = name;
                returnInfo["NamePath"] = comm.GetCurrentNamePath();
                if (m_context == null)
                {
                    m_context = ApplicationManager.Instance.CurrentApplication.CurrentContext;
                }
                CommandEventArgs args = new CommandEventArgs("PropertyChange", new GuidPath(comm).GetPathFromLastGuid(), m_context, returnInfo);
                args.Context.CurrentApplication.Session.Commands.SendCommandEvent(this, args);
            }
        }
    }

    public class ApplyStateCommand : ModelCommand
    {
        private ApplyStateCommand()
        {
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            IDocumentComm currDocument = args.Context.CurrentDocument;

            Dictionary<string, object> info = args.Data;
            // Both keys are required, or nothing happens. An XPath result that is not a comm is
            // ignored.
            if (info.ContainsKey("Path") && info.ContainsKey("State"))
            {
                string path = (string)info["Path"];
                string state = (string)info["State"];

                object node = currDocument.RunXPath(path);
                if (node is ICommBase)
                {
                    ((ICommBase)node).State = state;
                }
            }
        }
    }
}
