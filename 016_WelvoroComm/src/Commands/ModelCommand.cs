/*
 * A base for commands that act on objects found by path. TargetPaths is resolved through PathComm
 * each time GetTargets is called, and ForObjectType is stored for subclasses. The constructor
 * makes sure "ForObjectType" is in the cache field list exactly once, creating the list if the
 * base left it null.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using System.Linq;

namespace Welvoro.Comm.Commands
{
    public abstract class ModelCommand : CommandBase
    {
        private string m_targetPath;
        private string m_objectType;


        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ModelCommand")]
        [System.ComponentModel.Description("The type to base data on.")]
        public string ForObjectType
        {
            get { return m_objectType; }
            set { m_objectType = value; }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ModelCommand")]
        [System.ComponentModel.Description("The paths to the comms.")]
        public string TargetPaths
        {
            get { return m_targetPath; }
            set { m_targetPath = value; }
        }

        public ModelCommand()
            : base()
        {
            if (m_cacheFields == null)
                m_cacheFields = new List<string>();
            if (!m_cacheFields.Contains("ForObjectType"))
                m_cacheFields.Add("ForObjectType");
        }

        /// <summary>
        /// Targets are looked up on every call rather than cached, so they reflect the current
        /// model.
        /// </summary>
        public virtual List<ICommBase> GetTargets(ICommContext context)
        {
            return PathComm.FindObjects(this.TargetPaths,context);
        }


    }

}
