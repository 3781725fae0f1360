/*
 * Keeps a duplicate of the document at DataPath inside the document at LocalDataPath, and can copy
 * that duplicate's state back onto the original. Initialize, under a parent that is a virtual data
 * handler, points LocalDataPath at the parent's temporary container and puts a new comm of type
 * ForObjectType there, named after the last segment of VirtualPath. refreshData replaces the
 * duplicate with a fresh one, and applyData writes its state back. Both look up the two documents
 * through the context on every call, so LocalDataPath must be set beforehand, either by Initialize
 * or from state. The container accepts expressions only from IGuidComm callers and reports them as
 * processed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// wraps two document comms: the data comm and a local copy of it.
    /// the data can be copied into the local data path and its state
    /// applied back onto the original document.
    /// </summary>
    [CategoryOrder("DataTransformerComm", 2)]
    [CategoryOrder("Identity", 1)]
    [Serializable]
    public class DataTransformerComm: ExecutionContainer, IDataTransformerComm
    {
        protected string m_virtualPath;
        protected string m_virtualName;
        protected string m_localPath;

        /// <summary>
        /// proxy object path in content file
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("DataTransformerComm")]
        [Description("")]            
        public virtual string VirtualPath
        {
            get { return m_virtualPath; }
            set { m_virtualPath = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("DataTransformerComm")]
        [Description("")]            
        public virtual string VirtualName
        {
            get { return m_virtualName; }
            set { m_virtualName = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("DataTransformerComm")]
        [Description("")]            
        public string LocalDataPath
        {
            get { return m_localPath; }
            set { m_localPath = value;}
        }

        public override void Initialize(ICommContext context)
        {
            // bind the data proxies to this container.
            // if the parent is a virtual data handler, the local data
            // path points into its temporary container, and an object
            // of the configured type is placed there.
            IContainerComm repository = null;
            if (Parent is IVirtualDataHandlerComm)
            {
                repository = ((IVirtualDataHandlerComm)Parent).Temporary;
                // Overwrites whatever LocalDataPath held before Initialize ran.
                LocalDataPath = repository.GetCurrentNamePath();
            }

            if (!String.IsNullOrEmpty(ForObjectType))
            {
                ICommBase obj = CommFactory.GetComm(ForObjectType);
                if (obj != null)
                {
                    // The new object is named after the last '/'-separated segment of VirtualPath,
                    // so "Data/Items/Item" gives "Item". Without a repository, the object is
                    // created and named but added nowhere.
                    List<String> parts = StringUtilities.SplitByChar(VirtualPath, '/');
                    obj.Name = parts[parts.Count - 1];
                    if (repository != null)
                    {
                        // An existing child of that name is removed first, so the container ends
                        // up holding only the newly created object under that name.
                        if (repository.Contains(obj.Name))
                        {
                            repository.Remove(obj.Name);
                        }
                        repository.Add(obj);
                    }
                }
            }
            
            base.Initialize(context);
        }

        protected virtual void refreshData(ICommContext context)
        {
            IDocumentComm dataDocument = FindObject<IDocumentComm>(DataPath, context);
            IDocumentComm localDocument = FindObject<IDocumentComm>(LocalDataPath, context);
            // Removing the old copy first keeps one copy per name. The duplicate keeps the
            // original's name so that applyData can find it by that name.
            if (localDocument.Contains(dataDocument.Name))
            {
                localDocument.Remove(dataDocument.Name);
            }
            localDocument.Add(dataDocument.Duplicate(dataDocument.Name));
        }

        protected virtual void applyData(ICommContext context)
        {
            IDocumentComm dataDocument = FindObject<IDocumentComm>(DataPath, context);
            IDocumentComm localDocument = FindObject<IDocumentComm>(LocalDataPath, context);
            if (localDocument.Contains(dataDocument.Name))
            {
                ICommBase localCopy = localDocument[dataDocument.Name];
                // Only the state is copied back, and the original document object stays in place.
                // Nothing happens when no copy with its name exists.
                dataDocument.State = localCopy.State;
             }
        }

        /// <summary>
        /// Expressions are reported as processed without any work being done here.
        /// </summary>
        protected override bool processExpression(ICommContext context)
        {
            return true;
        }
        
        protected override bool canRunExpression(ICommBase caller, CommandEventArgs args)
        {
            // Only callers that implement IGuidComm may run expressions on this container.
            return caller is IGuidComm;
        }
        

        public override void RaiseEvent(ICommBase sender, ICommContext context)
        {
           
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return base.IsMatch(args);
        }
    }
}
