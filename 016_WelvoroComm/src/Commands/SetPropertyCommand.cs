/*
 * Writes one named property or atom value on the object found at a path. It uses the command's
 * PropertyPath, PropertyName and PropertyValue unless the args data supplies all three of Path,
 * Name and Value. A container receives the write through SetPropertyOrAtomValue. Any other object
 * receives it through SetProperty, whose exceptions are turned into an error message.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Commands
{
    public class SetPropertyCommand:ModelCommand
    {
        private string m_propertyPath;
        private string m_propertyName;
        private string m_propertyValue;

        [StateProperty(FieldTypes.Text)]
        [Category("SetPropertyCommand")]
        [Description("The source path.")]
        public string PropertyPath
        {
            get { return m_propertyPath; }
            set { m_propertyPath = value; }
        }
        [StateProperty(FieldTypes.Text)]
        [Category("SetPropertyCommand")]
        [Description("The source path.")]
        public string PropertyName
        {
            get { return m_propertyName; }
            set { m_propertyName = value; }
        }
        [StateProperty(FieldTypes.Text)]
        [Category("SetPropertyCommand")]
        [Description("The source path.")]
        public string PropertyValue
        {
            get { return m_propertyValue; }
            set { m_propertyValue = value; }
        }
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            string path = PropertyPath;
            string name = PropertyName;
            object value = PropertyValue;

            Dictionary<string, object> data = args.Data;

            //look for data overrides
            if (data.ContainsKey("Path") && data.ContainsKey("Name") && data.ContainsKey("Value"))
            {
                path = (string)data["Path"];
                name = (string)data["Name"];
                value = data["Value"];
            }
            // A value from the data keeps its own type, while the stored PropertyValue is always a
            // string.
            ICommBase comm = PathComm.FindObject(path, args.Context);
            if (comm is IContainerComm)
            {
                //this is a container, so look directly for an atom/comm
                ((IContainerComm)comm).SetPropertyOrAtomValue(name, value);
            }
            else
            {
                try
                {
                    // Any exception here is caught and logged with the name, path, value, this
                    // command and the context, and the command then returns normally.
                    comm.SetProperty(name, value);
                }
                catch (Exception)
                {
                    IApplicationComm app = args.Context.CurrentApplication;
                    string msg = string.Format("Error running command SetPropertyCommand with Name={0}, Path={1}, Value={2} on {3}({4})\nContext={5}\n", name, path, value, this, this.GUID, args.Context.ToString());
                    ((MessageLibrary)app["Messages"]).AddError("SetPropertyCommand Failed", msg, app.Session.CurrentContext);
                }
            }
        }
    }
}
