/*
 * Base for GUI actions that pair a data object with a view spec. Matching compares the
 * comma-separated MatchingProperties against command data entries of the same names. Running
 * searches DataPath and resolves ViewSpecPath. Only when both succeed does it pass the first
 * item's last-GUID path and the spec's GUID to doAction, then the inherited run.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using System.Collections.Generic;
    using Welvoro.Comm.Singletons;
    using Welvoro.Comm.Utils;
    using Atoms;
    using Base;
    using Commands;
    using Context;
    using Extensions;
    using Gui.Interfaces;
    using ViewSpecs;


    public class ActionGuiCommand : ExecutionContainerAction, IActionGuiCommand
    {
        /// <summary>
        /// Backing fields for the state properties: m_parentPath holds ViewSpecPath and
        /// m_destRunPath holds CopyRunTo.
        /// </summary>
        protected object m_value;
        protected IViewSpec m_viewSpec;
        protected string m_parentPath;
        protected string m_destRunPath;
        protected string m_friendlyLabel;
        protected string m_matchingProperties = string.Empty;
        protected int m_weight;

        [StateProperty(FieldTypes.Text)]
        public string ViewSpecPath
        {
            get { return m_parentPath; }
            set { m_parentPath = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public string CopyRunTo
        {
            get { return m_destRunPath; }
            set { m_destRunPath = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public string FriendlyLabel
        {
            get { return m_friendlyLabel; }
            set { m_friendlyLabel = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public string MatchingProperties
        {
            get { return m_matchingProperties; }
            set { m_matchingProperties = value; }
        }

        [StateProperty(FieldTypes.Integer)]
        public int PriorityWeight
        {
            get { return m_weight; }
            set { m_weight = value; }
        }

        /// <summary>
        /// Returns null when the path resolves to nothing or to an object that is not a view spec.
        /// </summary>
        public virtual IViewSpec GetViewSpec(ICommContext context)
        {
            var viewspec = Welvoro.Comm.Atoms.PathComm.FindObject(ViewSpecPath, context);
            if (viewspec is IViewSpec)
            {
                return viewspec as IViewSpec;
            }

            return null;
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            // An empty exclusion list is passed, so every listed property is checked.
            return checkArgs(args.Data, new List<string>());
        }

        protected virtual bool checkArgs(Dictionary<string, object> data, List<string> exclude)
        {
            // Example: with MatchingProperties "Mode,Kind" and data {Mode: "Edit"}, only Mode is
            // compared, by string form, against this action's Mode property. The match fails on
            // the first difference, and keys missing from the data are ignored.
            var propertiesToMatch = StringUtilities.SplitByComma(MatchingProperties);
            foreach (var key in propertiesToMatch)
            {
                if (data.ContainsKey(key))
                {
                    if (this.GetProperty(key).ToString() != data[key].ToString())
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            var items = SearchManager.Instance.PathSearch(DataPath, args.Context);
            var viewspec = GetViewSpec(args.Context);
            // Only the first search result is used. With no results, or no view spec, neither
            // doAction nor the inherited run happens.
            if (items.Count > 0 && viewspec != null)
            {
                var objpath = new GuidPath(items[0]);
                var objId = objpath.GetPathFromLastGuid();
                var viewSpecId = viewspec.GUID;
                doAction(objId, viewSpecId, caller, args);
                base.run(caller, args);
            }
        }

        /// <summary>
        /// Hook for subclasses; it does nothing here.
        /// </summary>
        protected virtual void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
        }
    }
}
