/*
 * Describes a list-view command through four text settings: parent search paths, a parent search
 * filter script, an item filter script and an item filter type. The constructor sets the command
 * key "ViewList" and names ParentSearchPaths and ItemFilterType as its matching properties.
 * IsMatch accepts a command only when its name is "ViewList" and no earlier action has marked it
 * handled, so a command that was already handled is left alone. doAction then resolves the object
 * named by objectId in the command's context.
 */
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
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
    //   ActionViewList
    // ----------------------------------------------------------------------------------------
    public class ActionViewList : ActionGuiCommand
    {




        // ------------------------------------------------
        //   ParentSearchPaths
        // ------------------------------------------------
        #region ParentSearchPaths
        private string m_parentSearchPaths;
        /// <summary>
        /// A text setting with no default. It is null until assigned and is stored exactly as
        /// given, including an empty string.
        /// </summary>
        [Category("ActionViewList")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ParentSearchPaths
        {
            // Returns the stored value unchanged, so a caller sees null before the first
            // assignment.
            get
            {
                return m_parentSearchPaths;
            }
            set
            {
                m_parentSearchPaths = value;
            }
        }
        #endregion

        // ------------------------------------------------
        //   ParentSearchFilterScript
        // ------------------------------------------------
        #region ParentSearchFilterScript
        private string m_parentSearchFilterScript;
        /// <summary>
        /// Stores the script as plain text; the setter does not parse or validate it.
        /// </summary>
        [Category("ActionViewList")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ParentSearchFilterScript
        {
            get
            {
                return m_parentSearchFilterScript;
            }
            set
            {
                m_parentSearchFilterScript = value;
            }
        }
        #endregion


        // ------------------------------------------------
        //   ItemFilterScript
        // ------------------------------------------------
        #region ItemFilterScript
        private string m_itemFilterScript;
        /// <summary>
        /// Follows the same storage rule as the other filter settings: the setter accepts any
        /// string, including null.
        /// </summary>
        [Category("ActionViewList")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ItemFilterScript
        {
            get
            {
                return m_itemFilterScript;
            }
            set
            {
                m_itemFilterScript = value;
            }
        }
        #endregion


        // ------------------------------------------------
        //   ItemFilterType
        // ------------------------------------------------
        #region ItemFilterType
        private string m_itemFilterType;
        /// <summary>
        /// One of the two properties named in MatchingProperties, the other being
        /// ParentSearchPaths.
        /// </summary>
        [Category("ActionViewList")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ItemFilterType
        {
            // Returns the stored type text without interpreting it.
            get
            {
                return m_itemFilterType;
            }
            set
            {
                m_itemFilterType = value;
            }
        }
        #endregion

        // --------------------
        //   ActionViewList:Constructor
        // --------------------
        #region ActionViewList:Constructor
        public ActionViewList() : base()
        {
            // Uses the same exact, case-sensitive name that IsMatch tests for.
            m_commandKey = "ViewList";
            // A single comma-separated string naming ParentSearchPaths and ItemFilterType, spelled
            // exactly as the property names in this class.
            MatchingProperties = "ParentSearchPaths,ItemFilterType";

        }
        #endregion

        // ------------------------------------------------
        //   IsMatch
        // ------------------------------------------------
        #region IsMatch
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "ViewList" && args.Handled == false)
            {
                // Match the required arguments in the data
                if (checkArgs(args.Data, new List<string>()))
                {
                    // Matches only unhandled "ViewList" commands. An empty list of required keys is
                    // passed to checkArgs.
                    return true;
                }
            }
            // No Match
            return false;
        }
        #endregion


        // --------------------
        //   ActionViewList:doAction
        // --------------------
        #region ActionViewList:doAction
        // ----------------------------------------
        //   doAction
        // ----------------------------------------
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            // Looks up objectId in args.Context as an ICommBase, the broadest interface these
            // actions ask for.
            ICommBase comm = FindObject<ICommBase>(objectId, args.Context);
        }
        #endregion
    }
}
