/*
 * Save command keyed SavePicture whose run only passes the sender and context to RaiseEvent. The
 * file extension and the view to capture from are held as text state properties. The constructor
 * lists DataPath, Status, FileName, ChosenExt and ViewToCaptureFrom as data argument names.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Graphics.Commands
{
    public class SavePictureCommand : SaveCommand
    {
        private string m_chosenExt;
        private string m_viewToCapture;

        [StateProperty(FieldTypes.Text)]
        [Category("SavePicture")]
        [Description("")]
        public virtual string ChosenExt
        {
            get { return m_chosenExt; }
            set { m_chosenExt = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("SavePicture")]
        [Description("")]
        public virtual string ViewToCaptureFrom
        {
            get { return m_viewToCapture; }
            set { m_viewToCapture = value; }
        }

        public SavePictureCommand()
        {
            CommandKey = "SavePicture";

            m_dataArgPropertyNames = "DataPath,Status,FileName,ChosenExt,ViewToCaptureFrom";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }

        /// <summary>
        /// Builds the event data by reading each name in DataArgPropertyNames through
        /// GetPropertyOrAtomValue. With no names the dictionary stays empty, and a repeated name
        /// overwrites its earlier entry: "FileName,FileName" yields one key. The CommandKey serves
        /// as both the command name and the target name.
        /// </summary>
        protected override CommandEventArgs getArgs(ICommContext context, CommandMode mode)
        {
            Dictionary<string, object> dataStuff = new Dictionary<string, object>();
            if (!String.IsNullOrEmpty(DataArgPropertyNames))
            {
                List<string> props = StringUtilities.SplitByComma(DataArgPropertyNames);
                foreach (string prop in props)
                {
                    dataStuff[prop] = GetPropertyOrAtomValue(prop);
                }
            }
            return new CommandEventArgs(CommandKey, buildTarget(CommandKey, context), context, dataStuff, "", mode);
        }
    }
}
