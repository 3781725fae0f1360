/*
 * Command that reads a value from one object and writes it onto another. Both the source and the
 * destination are found by path, and each is given a property or atom name. The four settings come
 * from the command's properties, unless the event data supplies all four together. When the
 * source, the value or the destination is missing, the command returns without doing anything. An
 * "Args" container that lacks the destination entry gets a new child built from the value.
 */
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Commands
{
	public class CopyPropertyCommand : ModelCommand
	{
		private string m_sourcePath;
		private string m_destinationPath;
		private string m_sourceName;
		private string m_destinationName;


        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("CopyPropertyCommand")]
        [System.ComponentModel.Description("The source path.")]
        public string SourcePath
        {
            get
            {
                return m_sourcePath;
            }

            set
            {
                m_sourcePath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("CopyPropertyCommand")]
        [System.ComponentModel.Description("The source path.")]
        public string DestinationPath
        {
            get
            {
                return m_destinationPath;
            }

            set
            {
                m_destinationPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("CopyPropertyCommand")]
        [System.ComponentModel.Description("The source path.")]
        public string SourceName
        {
            get
            {
                return m_sourceName;
            }

            set
            {
                m_sourceName = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("CopyPropertyCommand")]
        [System.ComponentModel.Description("The source path.")]
        public string DestinationName
        {
            get
            {
                return m_destinationName;
            }

            set
            {
                m_destinationName = value;
            }
        }

        public CopyPropertyCommand()
        {
            // The key the base IsMatch compares with incoming command names.
            CommandKey = "CopyProperty";
        }



        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            string sourcePath = SourcePath;
            string destinationPath = DestinationPath;
            string sourceName = SourceName;
            string destinationName = DestinationName;
            object value = null;

            Dictionary<string, object> data = args.Data;
            // The event data overrides the settings only when all four keys are present. Each
            // value must be a string, or the cast throws.
            if ((data.ContainsKey("SourcePath")) && (data.ContainsKey("SourceName")) &&
                        (data.ContainsKey("DestinationPath")) && (data.ContainsKey("DestinationName")))
            {
                sourcePath = (string)data["SourcePath"];
                sourceName = (string)data["SourceName"];
                destinationPath = (string)data["DestinationPath"];
                destinationName = (string)data["DestinationName"];
            }

            ICommBase source = Welvoro.Comm.Atoms.PathComm.FindObject(sourcePath, args.Context);
            if (source == null) //will be null if nothing was found.
            {
                return; //nothing to copy from so return;
            }

            if (source is IContainerComm)
            {
                // A container can supply the value either from a property or from a child atom
                // with that name; any other object only from a property.
                value = ((IContainerComm)source).GetPropertyOrAtomValue(sourceName);
            }
            else
            {
                value = source.GetProperty(sourceName);
            }

            // A null value counts as nothing to copy, so null never overwrites a destination.
            if (value == null)
            {
                return;
            }

            ICommBase destination = Welvoro.Comm.Atoms.PathComm.FindObject(destinationPath, args.Context);
            if (destination == null)
            {
                return; //No parent is going to be found.
            }
            else if (destination is IContainerComm)
            {
                // For example, copying Total=5 into an Args container with no Total entry first
                // adds a new child named Total, built from 5, and then sets it to 5. Any other
                // container must already accept the name for SetPropertyOrAtomValue.
                if ((destination is SimpleContainerComm) && (destination.Name == "Args")
                    && (((IContainerComm)destination).GetPropertyOrAtomValue(destinationName) == null))
                {
                    ICommBase newItem = Welvoro.Comm.Base.CommFactory.ConvertToComm(value);
                    newItem.Name = destinationName;
                    ((IContainerComm)destination).Add(newItem);
                }
                ((IContainerComm)destination).SetPropertyOrAtomValue(destinationName, value);
            }
            else
            {
                destination.SetProperty(destinationName, value);
            }
        }
    }
}
