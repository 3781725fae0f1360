/*
 * Command that acts as a container of other commands. Its run does no work beyond refreshing
 * PathKey, and it matches every event. PathKey is set to the GUID of the context's
 * "OriginatingActor", or else of its "ForObjectId". It is refreshed whenever a cache key is
 * requested, an event is matched or the container is run, so the key follows the object the
 * container currently serves.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
    public class CommandContainer : CommandBase
    {
        private bool m_addMoreCommand;
        /// <summary>
        /// Defaults to 50.
        /// </summary>
        private int m_maxItems = 50;
        private string m_pathkey;

        public CommandContainer()
        {
            this.CommandKey = "Container";

           
            if (m_cacheFields == null)
            {
                m_cacheFields = new List<string>();
            }

            if (!m_cacheFields.Contains("PathKey"))
            {
                // Inserting at position 0 puts PathKey ahead of the CommandKey entry that the base
                // constructor has already added.
                m_cacheFields.Insert(0, "PathKey");
            }
        }

        [StateProperty(FieldTypes.Integer)]
        [Category("CommandContainer")]
        [Description("")]
        public virtual int MaxItems
        {
            get { return m_maxItems; }
            set { m_maxItems = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ExecutionContainer")]
        [Description("")]
        public virtual bool IncludeMore
        {
            get { return m_addMoreCommand; }
            set { m_addMoreCommand = value; }
        }

        #region Cached Caching

        [StateProperty(FieldTypes.Text)]
        [Category("ExecutionContainer")]
        [Description("")]
        public virtual string PathKey
        {
            get { return m_pathkey; }
            set { m_pathkey = value; }
        }

        public virtual void UpdatePathKey(ICommContext context)
        {
            // OriginatingActor wins over ForObjectId. If the context holds neither, PathKey keeps
            // its previous value. Either object must be an IGuidComm, or the cast throws.
            if (context.GetObject("OriginatingActor") != null)
            {
                this.PathKey = ((IGuidComm)context.GetObject("OriginatingActor")).GUID;
            }
            else if (context.GetObject("ForObjectId") != null)
            {
                this.PathKey = ((IGuidComm)context.GetObject("ForObjectId")).GUID;
            }
        }

        public override string GetCacheKey(ICommContext context)
        {
            // The display name and PathKey are refreshed before the base class builds the key, so
            // the key reflects the current context.
            UpdateDisplayName(context);
            UpdatePathKey(context);
            return base.GetCacheKey(context);
        }

        #endregion Cached Caching

        public override void Add(ICommBase itemComm, int insertAt)
        {
            base.Add (itemComm, insertAt);
        }

        #region Command Members

        public override bool IsMatch(CommandEventArgs args)
        {
            // Always matches, whatever the command name, and refreshes PathKey as a side effect.
            UpdatePathKey(args.Context);
            return true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            UpdatePathKey(args.Context);

            return;
        }

        #endregion Command Members
    }
}
