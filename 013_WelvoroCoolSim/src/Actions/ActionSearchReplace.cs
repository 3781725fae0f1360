/*
 * Holds the settings of a search-and-replace command as state properties. These are the text to
 * find and its replacement, two flags that start as true, a selection group name, and a separate
 * parse type for the search side and the replace side. The constructor registers the command key
 * "SearchReplace". IsMatch accepts any command with that name and does not look at whether another
 * action has already handled it. doAction resolves the object named by objectId in the command's
 * context.
 */
using System.ComponentModel;
using System.Text.RegularExpressions;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.CoolSim.Actions;

namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionSearchReplace
    // ----------------------------------------------------------------------------------------
    public class ActionSearchReplace : ActionGuiCommand
    {
        // ------------------------------------------------
        //   SearchString
        // ------------------------------------------------
        #region SearchString
        private string m_search;
        /// <summary>
        /// Both text properties are plain stored values with no trimming or validation. They stay
        /// null until a caller assigns them, so any reader has to allow for null.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ActionOpenSearchReplaceDialog")]
        [Description(".")]
        public virtual string SearchString
        {
            get
            {
                return m_search;
            }
            set
            {
                m_search = value;
            }
        }
        #endregion
        // ------------------------------------------------
        //   ReplaceString
        // ------------------------------------------------
        #region ReplaceString
        private string m_replace;
        /// <summary>
        /// Carries the same category and text field type as SearchString, and is stored
        /// independently of it.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ActionOpenSearchReplaceDialog")]
        [Description(".")]
        public virtual string ReplaceString
        {
            get
            {
                return m_replace;
            }
            set
            {
                m_replace = value;
            }
        }
        #endregion
        // ------------------------------------------------
        //   IsSearchOnly
        // ------------------------------------------------
        #region IsSearchOnly
        protected bool m_isSearchOnly = true;
        /// <summary>
        /// The field initializer makes this true, so a new command is in search-only mode until its
        /// state sets it to false. Unlike the text properties, it has no category or description
        /// attribute.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsSearchOnly
        {
            get
            {
                return m_isSearchOnly;
            }
            set
            {
                m_isSearchOnly = value;
            }
        }
        #endregion

        // ------------------------------------------------
        //   IsSelectingMatches
        // ------------------------------------------------
        #region IsSelectingMatches
        protected bool m_isSelectingMatches = true;
        /// <summary>
        /// Also starts as true through its field initializer. The setter only stores the value, so
        /// changing it has no side effects and raises no notification.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsSelectingMatches
        {
            get
            {
                return m_isSelectingMatches;
            }
            set
            {
                m_isSelectingMatches = value;
            }
        }
        #endregion

        // ------------------------------------------------
        //   SelectionGroupName
        // ------------------------------------------------
        #region SelectionGroupName
        private string m_selectionGroupName;
        /// <summary>
        /// Stored like the other text settings: it is null until assigned and is written through
        /// without any checks.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ActionOpenSearchReplaceDialog")]
        [Description(".")]
        public virtual string SelectionGroupName
        {
            get
            {
                return m_selectionGroupName;
            }
            set
            {
                m_selectionGroupName = value;
            }
        }
        #endregion

        // ------------------------------------------------
        //   ReplaceParseType
        // ------------------------------------------------
        #region ReplaceParseType
        private ParseTypes m_replaceParseType;

        /// <summary>
        /// The parsing method of the search.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("Form")]
        [Description("The parsing method of the search.")]
        public virtual ParseTypes ReplaceParseType
        {
            // The backing field is an enum, so until something assigns it, this returns the
            // ParseTypes member whose numeric value is zero.
            get
            {
                return m_replaceParseType;
            }
            set
            {
                m_replaceParseType = value;
            }
        }
        #endregion
        // ------------------------------------------------
        //   SearchParseType
        // ------------------------------------------------
        #region SearchParseType
        private ParseTypes m_searchParseType;
        /// <summary>
        /// Mirrors ReplaceParseType with its attributes in a different order, which makes no
        /// difference at run time. The two parse types are stored separately, so setting one leaves
        /// the other unchanged.
        /// </summary>
        [Category("Form")]
        [Description("The parsing method of the search.")]
        [StateProperty(FieldTypes.String50)]
        public virtual ParseTypes SearchParseType
        {
            get
            {
                return m_searchParseType;
            }
            set
            {
                m_searchParseType = value;
            }
        }
        #endregion


        // --------------------
        //   ActionSearchReplace:Constructor
        // --------------------
        #region ActionSearchReplace:Constructor
        public ActionSearchReplace() : base()
        {
            // IsMatch compares command names with ==, which in C# is ordinal and case-sensitive. A
            // command named "searchreplace" would therefore not match this key.
            m_commandKey = "SearchReplace";
        }
        #endregion
        // ------------------------------------------------
        //   IsMatch
        // ------------------------------------------------
        #region IsMatch
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "SearchReplace") return true;
            // No Match
            return false;
        }
        #endregion


        // --------------------
        //   ActionSearchReplace:doAction
        // --------------------
        #region ActionSearchReplace:doAction
        // ----------------------------------------
        //   doAction
        // ----------------------------------------
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            // Resolves objectId against args.Context and asks only for the ICommBase interface,
            // not a more specific type.
            ICommBase comm = FindObject<ICommBase>(objectId, args.Context);
        }
        #endregion
    }
}
