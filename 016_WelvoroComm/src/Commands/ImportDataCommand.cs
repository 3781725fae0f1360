/*
 * Imports a CSV file into the single container found at a data path. An event is raised after
 * every status change, so listeners can follow the sequence. On success the statuses are
 * ImportStart, ImportSuccess, ImportEnd and then Idle. A missing file gives ImportStart,
 * ImportFailed, ImportEnd and Idle. A bad path or file name gives ImportFailed and then Idle.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;

using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using FirebirdSql.Data.FirebirdClient;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Guids;

namespace Welvoro.Comm.Commands
{
    public class ImportDataCommand : ModelCommand
    {
        protected ImportTableStatus m_currentStatus;
        protected string m_filename;
        protected bool m_needsRenaming;

        [StateProperty(Welvoro.Comm.Base.FieldTypes.String50)]
        [Category("OpenCommand")]
        [Description("")]
        public ImportTableStatus Status
        {
            get { return m_currentStatus; }
            set { m_currentStatus = value; }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("OpenCommand")]
        [Description("")]
        public virtual string FileName
        {
            get { return m_filename; }
            set { m_filename = value; }
        }

        public ImportDataCommand()
            : base()
        {
            CommandKey = "ImportDataC";
            m_dataArgPropertyNames = "DataPath,Status,FileName,ResultData";
            m_currentStatus = ImportTableStatus.Idle;
        }

        /// <summary>
        /// DataPath and FileName come from the command's own properties first. A container sender's
        /// string values of the same names override them.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            string dataPath = this.DataPath;
            string filename = this.FileName;
            if (sender is IContainerComm)
            {
                object pathProperty = sender.GetPropertyOrAtomValue("DataPath", false);
                if (pathProperty is string)
                    dataPath = (string)pathProperty;
                object fileProperty = sender.GetPropertyOrAtomValue("FileName", false);
                if (fileProperty is string)
                    filename = (string)fileProperty;
            }
            // If either value is still empty, the args entries override both. This can include
            // replacing the one that was already set.
            if (string.IsNullOrEmpty(dataPath) || string.IsNullOrEmpty(filename))
            {
                if (args.Data.ContainsKey("DataPath"))
                    dataPath = (string)args.Data["DataPath"];
                if (args.Data.ContainsKey("FileName"))
                    filename = (string)args.Data["FileName"];
            }
            if (string.IsNullOrEmpty(dataPath) || string.IsNullOrEmpty(filename))
            {
                Status = ImportTableStatus.ImportFailed;
                RaiseEvent(this, args.Context);
                return;
            }
            List<ICommBase> comms = PathComm.FindObjects(dataPath,args.Context);
            IApplicationComm appComm = args.Context.CurrentApplication;
            // The path must resolve to exactly one object, and it must be a container; no match or
            // several matches both fail.
            if (comms.Count == 1)
            {
                if (comms[0] is IContainerComm)
                {
                    m_currentStatus = ImportTableStatus.ImportStart;
                    RaiseEvent(this, args.Context);
                    // Start and end events bracket the whole import, including the missing-file
                    // case, and the reporter is pushed and popped in the same span.
                    fireStartLongOperationEvent(args.Context);
                    
                    PushReporter(args.Context);
                    
                    if (!File.Exists(filename))
                    {
                        Status = ImportTableStatus.ImportFailed;
                        RaiseEvent(this, args.Context);
                        args.Context.CurrentApplication.GetMessageLibrary().AddError("File Missing", "Trying to open file that doesn't exist." +
                            "\n(" + filename +")", args.Context);
                    }
                    else
                    {
                        // The container path becomes the import's parent, and the input is always
                        // read as CSV.
                        ImportComm import = new ImportComm();
                        import.ParentPath = dataPath;
                        import.InputFilePath = filename;
                        import.ImportInputType = ImportCommInputType.CSV;
                        RunResultComm resultComm = new RunResultComm();
                        string result = import.PerformImport(resultComm,args.Context);
                        if (!string.IsNullOrEmpty(result))
                        {
                            // Success is decided by finding "Successful" anywhere in the returned
                            // text; any other non-empty text is reported as a warning, and a null
                            // or empty result gets its own warning.
                            if (result.IndexOf("Successful") >= 0)
                            {
                                ((MessageLibrary)appComm["Messages"]).AddInformation("Import Notification", result, 8, appComm.Session.CurrentContext);
                                m_currentStatus = ImportTableStatus.ImportSuccess;
                                RaiseEvent(this, args.Context);
                            }
                            else
                            {
                                Status = ImportTableStatus.ImportFailed;
                                RaiseEvent(this, args.Context);
                                ((MessageLibrary)appComm["Messages"]).AddWarning("Import Warning", result, appComm.Session.CurrentContext);
                            }
                        }
                        else
                        {
                            Status = ImportTableStatus.ImportFailed;
                            RaiseEvent(this, args.Context);
                            ((MessageLibrary)appComm["Messages"]).AddWarning("Import Warning", "No response from import results.", appComm.Session.CurrentContext);
                        }
                    }
                    PopReporter(args.Context);
                    // ImportEnd follows either outcome, so it does not mean success; the preceding
                    // status says which.
                    m_currentStatus = ImportTableStatus.ImportEnd;
                    RaiseEvent(this, args.Context);
                    fireEndLongOperationEvent(args.Context);
                }
                else
                {
                    Status = ImportTableStatus.ImportFailed;
                    RaiseEvent(this, args.Context);
                }
            }
            else
            {
                Status = ImportTableStatus.ImportFailed;
                RaiseEvent(this, args.Context);
            }
            // Every path ends by returning the status to Idle and raising one more event.
            m_currentStatus = ImportTableStatus.Idle;
            RaiseEvent(this, args.Context);
        }
    }
}
