/*
 * Builds a preferences dialog from the application's preference groups and edits a copy of them.
 * RebuildPreferencesViewSpec has PreferenceText plan pages and sections, then creates one page
 * view per planned page with its settings, optional sections and hints. Activate copies the
 * planned groups into a child container named by c_workName and binds every page, section and
 * setting to that copy. ApplyValues later writes the copy back into the application preferences
 * and fires PreferencesUpdated.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class PreferenceDialogViewSpec : NodeViewSpec
    {
		#region Constants (Static Fields)

		/// <summary>
		/// Name of the child container that holds the duplicated groups being edited.
		/// </summary>
		public const string c_workName = "Working Data";

		#endregion Constants (Static Fields)

		#region Static Fields

		static public string DisplayName(string name)
		{
			return PreferenceText.DisplayName(name);
		}

		#endregion Static Fields

		#region Instance Fields

		/// <summary>
		/// Names of pages that receive ScriptsToRun as their Rules; it starts empty from the ctor,
		/// and the GroupsToRunScripts setter replaces it.
		/// </summary>
		public List<string> m_groupsToRun = null;
		public List<string> m_scriptsToRun = null;
		/// <summary>
		/// When true and a control proxy exists, Activate skips the rebuild and runs only the base
		/// activation.
		/// </summary>
		private bool m_isOpened = false;

		#endregion Instance Fields

		#region Properties

		#region IsOpened

		[StateProperty(FieldTypes.Boolean)]
		public virtual bool IsOpened
		{
			get { return m_isOpened; }
			set { m_isOpened = value; }
		}

		#endregion IsOpened

		[StateProperty(FieldTypes.Text)]
		public string GroupsToRunScripts
		{
			get
			{
				return StringUtilities.JoinByComma(m_groupsToRun);
			}
			set
			{
				m_groupsToRun = StringUtilities.SplitByComma(value);
			}
		}

		/// <summary>
		/// Rule text for the pages listed in GroupsToRunScripts; it is held as a list and exposed
		/// comma-joined.
		/// </summary>
		[StateProperty(FieldTypes.Text)]
		public string ScriptsToRun
		{
			get
			{
				return StringUtilities.JoinByComma(m_scriptsToRun);
			}
			set
			{
				m_scriptsToRun = StringUtilities.SplitByComma(value);
			}
		}

		#endregion Properties

		#region Instance Fields

		private List<PreferenceText.Page> m_pages = new List<PreferenceText.Page>();
		/// <summary>
		/// Each setting control that addSetting created, paired with its group name, so that
		/// Activate can rebind it to the working copy.
		/// </summary>
		private readonly List<KeyValuePair<IViewSpec, string>> m_settingGroups = new List<KeyValuePair<IViewSpec, string>>();

		#endregion Instance Fields

		#region Ctors

		public PreferenceDialogViewSpec()
		{
			m_type = ControlTypes.PreferenceDialog;
			m_groupsToRun = new List<string>();
		}

		#endregion Ctors

		#region Functions

		/// <summary>
		/// Accepts the working container by its name whatever the base rule returns, so the Add
		/// call in Activate goes through.
		/// </summary>
		public override bool CanAddObject(ICommBase itemComm)
		{
			return itemComm.Name == c_workName || base.CanAddObject(itemComm);
		}

		public override void Activate(ICommContext context, bool recurse)
		{
			// The early return applies only when a proxy exists; without one the tree is rebuilt
			// even if IsOpened is set.
			if (ControlProxy != null)
			{
				if (IsOpened)
				{
					base.Activate(context, recurse);
					return;
				}

				ControlProxy.Children.Clear();
			}

			RebuildPreferencesViewSpec(context);
			EditorLayout.Normalize(this);

			BuildSpec(context, true);
			InitializeSpec(context, true);
			UpdateSpec(context, true);

			EditorLayout.Normalize(this);
			Rebuild(context, true);
			InitializeControl(context, true);

			// Replaces any copy left by an earlier activation, so stale edits are dropped.
			if (Contains(c_workName))
			{
				Remove(c_workName);
			}
			IContainerComm workContainer = new SimpleContainerComm();
			workContainer.Name = c_workName;

			Add(workContainer);

			IPreferencesComm settingsGroup = (IPreferencesComm)CurrentContext.CurrentApplication["Preferences"];

			// Distinct copies a group used by several sections only once; a group that the
			// preferences object lacks is skipped.
			foreach (string path in m_pages.SelectMany(page => page.Sections).Select(section => section.Group).Distinct())
			{
				if (settingsGroup.Contains(path))
				{
					workContainer.Add(settingsGroup[path].Duplicate(path));
				}
			}

			// With GUID abc, page Display binds to abc/Working Data/Display and its setting Theme
			// binds to abc/Working Data/Display/Theme, so edits land in the copy.
			string workingPathPrefix = GUID + "/" + c_workName + "/";

			foreach (var group in GetCommChildren<PreferenceGroupViewSpec>(false))
			{
				group.DataPath = workingPathPrefix + group.PreferenceGroupPath;
				foreach (var section in group.GetCommChildren<PreferenceSectionViewSpec>(false))
				{
					section.DataPath = workingPathPrefix + section.PreferenceGroupPath;
				}
			}

			foreach (var kvp in m_settingGroups)
			{
				kvp.Key.DataPath = workingPathPrefix + kvp.Value + "/" + kvp.Key.Name;
			}

			SelectedIndex = 0;
			base.Activate(context, recurse);

			Reset(context, true);
			RefreshValues(context, true);
			PerformLayout(context, true);

			doInternalPostSelect(context);
		}

		/// <summary>
		/// Clears Rules on every page, so only the selected page can carry scripts, and only if its
		/// name is in m_groupsToRun. Nothing more happens when SelectedIndex is not below the page
		/// count, for example index 3 with three pages.
		/// </summary>
		protected void doInternalPostSelect(ICommContext context)
		{
			List<PreferenceGroupViewSpec> groups = GetCommChildren<PreferenceGroupViewSpec>(false);
			foreach (PreferenceGroupViewSpec pref in groups)
			{
				pref.Rules = "";
			}

			if (groups.Count > SelectedIndex)
			{
				IViewSpec pref = groups[SelectedIndex];

				// if the selectedIndex's group is in the list of groupsToDoScripts
				// then copy the appropriate rules on this PreferenceDialogViewSpec object
				// into the selectedIndex's group object.
				if (m_groupsToRun.Contains(pref.Name))
				{
					pref.Rules = ScriptsToRun;
					pref.RuleKeys = RuleKeys;
				}

				ControlProxy.SelectedIndex = SelectedIndex;

				pref.Visible = true;

				context.AddObjectItem("ViewSpec", this);
				RefreshValues(context, true);
				pref.RefreshValues(context, true);
				PerformLayout(context, true);
				pref.PerformLayout(context, true);

				// activate the group at selectedIndex.
				((PreferenceGroupViewSpec)pref).DoActivation(context);
			}
		}

		/// <summary>
		/// Handles only events from this view or from controls whose BuddyId is this GUID, which
		/// addSetting sets; every other event goes to the base.
		/// </summary>
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			if (args.CommandName == "Selected")
			{
				if (sender == this || (sender is IViewSpec && ((IViewSpec)sender).BuddyId == GUID))
				{
					base.HandleCommandEvent(sender, args);
					doInternalPostSelect(args.Context);
					return;
				}
			}

			if (args.CommandName == "ValueChanged")
			{
				if (sender == this || (sender is IViewSpec && ((IViewSpec)sender).BuddyId == GUID))
				{
					// Applies the sender's values to its bound data, which is the working copy,
					// then refreshes only the enclosing page, without recursion.
					PreferenceGroupViewSpec pref = (PreferenceGroupViewSpec)sender.GetNextCommParentByType("PreferenceGroupViewSpec");
					((IViewSpec)sender).ApplyValues(args.Context, true);
					if (pref != null)
						pref.RefreshValues(args.Context, false);
					return;
				}
			}

			base.HandleCommandEvent(sender, args);
		}

		public override void Play(ICommContext context, bool recurse)
		{
			base.Play(context, recurse);
			return;
		}

		public override void Rebuild(ICommContext context, bool recurse)
		{
			// Start by doing normal behavior
			base.Rebuild(context, recurse);
		}

		/// <summary>
		/// Runs the base pass recursively whatever recurse says, then commits the copy: a group
		/// missing from the first preferences child is added as a duplicate, and an existing group
		/// takes the copy's State. With no working container, nothing is committed and no event
		/// fires.
		/// </summary>
		public override void ApplyValues(ICommContext context, bool recurse)
		{
			base.ApplyValues(context, true);

			if (!Contains(c_workName))
				return;

			IContainerComm workContainer = (IContainerComm)this[c_workName];

			List<IPreferencesComm> children = CurrentContext.CurrentApplication.GetCommChildren<IPreferencesComm>(false);
			foreach (IPreferencesGroupComm groupInWork in workContainer.GetCommChildren<IPreferencesGroupComm>(false))
			{
				if (!children[0].Contains(groupInWork.Name))
				{
					children[0].Add(groupInWork.Duplicate(groupInWork.Name));
				}
				else
				{
					children[0][groupInWork.Name].State = groupInWork.State;
				}
			}

			FirePreferencesHaveUpdated(true);
		}

		/// <summary>
		/// Sends a targeted PreferencesUpdated command with an empty parameter dictionary.
		/// </summary>
		public virtual void FirePreferencesHaveUpdated(bool fireEvent)
		{
			Dictionary<string, object> dict = new Dictionary<string, object>();
			string targetStr = buildTarget("Application.PreferencesUpdated", CurrentContext);

			CommandEventArgs args = new CommandEventArgs("PreferencesUpdated", targetStr, CurrentContext, dict, "", CommandMode.Targeted);
			FireEvent(args, fireEvent);
		}

		public List<string> GetPreferencePaths()
		{
			return m_pages.Select(page => page.Title).ToList();
		}

		public virtual List<IPreferencesGroupComm> GetVisiblePreferenceGroups(ICommContext context)
		{
			List<IPreferencesGroupComm> result = new List<IPreferencesGroupComm>();

			List<IPreferencesComm> children = CurrentContext.CurrentApplication.GetCommChildren<IPreferencesComm>(false);
			foreach (IPreferencesGroupComm group in children[0].GetCommChildren<IPreferencesGroupComm>(false))
			{
				if (group.GetIsAvailableForViewer(context))
					if (children[0].GetIsParentVisible(group.Name, CurrentContext))
						result.Add(group);
			}

			return result;
		}

		/// <summary>
		/// Pairs each page title with the preferences child of the same name, or with null when
		/// there is none.
		/// </summary>
		public List<CBPair<ICommBase,string>> GetPreferenceGroupsAndPaths()
		{
			List<CBPair<ICommBase, string>> result = new List<CBPair<ICommBase, string>>();

			IPreferencesComm group = CurrentContext.CurrentApplication.GetCommChildren<IPreferencesComm>(false)[0];

			foreach (var page in m_pages)
			{
				result.Add(new CBPair<ICommBase, string>(group.Contains(page.Name) ? group[page.Name] : null, page.Title));
			}

			return result;
		}

		[LaunchableMethod("PreferenceBuilder")]
		public virtual void RebuildPreferencesViewSpec(ICommContext context)
		{
			Clear<PreferenceGroupViewSpec>();
			m_settingGroups.Clear();

			var groupInfos = new Dictionary<string, Dictionary<string, ICommBase>>();
			var pageInfos = new List<KeyValuePair<string, List<string>>>();

			List<IPreferencesComm> children = context.CurrentApplication.GetCommChildren<IPreferencesComm>(false);
			// Takes only the first group of each name that is available and visible. Its items are
			// the children that are not state-applier containers, are listed in VerifiedChildren
			// and come first under their name, in child order.
			foreach (IPreferencesGroupComm group in children[0].GetCommChildren<IPreferencesGroupComm>(false))
			{
				if (group.GetIsAvailableForViewer(context))
					if (children[0].GetIsParentVisible(group.Name, context))
						if (!groupInfos.ContainsKey(group.Name))
						{
							Dictionary<string, ICommBase> valueInfos = new Dictionary<string, ICommBase>();
							List<string> values = new List<string>();
							foreach (ICommBase child in group)
							{
								if (!(child is IStateApplierContainer) && group.VerifiedChildren.Contains(child.Name) &&
									!valueInfos.ContainsKey(child.Name))
								{
									valueInfos[child.Name] = child;
									values.Add(child.Name);
								}
							}
							groupInfos[group.Name] = valueInfos;
							pageInfos.Add(new KeyValuePair<string, List<string>>(group.Name, values));
						}
			}

			// The plan may name only the groups and items collected above; the dictionary lookup
			// below throws for any other name.
			m_pages = PreferenceText.Plan(pageInfos);

			foreach (var page in m_pages)
			{
				var group = new PreferenceGroupViewSpec
				{
					Name = page.Name,
					PreferenceGroupPath = page.Name,
					Label = page.Title,
					Height = -1,
				};
				if (m_groupsToRun.Contains(group.Name))
				{
					group.Rules = ScriptsToRun;
				}
				Add(group);

				foreach (var section in page.Sections)
				{
					NodeViewSpec container = group;
					if (section.Caption != null)
					{
						var sectionControl = new PreferenceSectionViewSpec
						{
							Name = section.Caption + " section",
							PreferenceGroupPath = section.Group,
							Label = section.Caption,
						};
						group.Add(sectionControl);
						container = sectionControl;
					}

					foreach (var name in section.Items)
					{
						addSetting(container, section.Group, groupInfos[section.Group][name]);
					}
				}
			}
		}

		/// <summary>
		/// Builds one setting's control. BuddyId routes the control's events to this dialog, and
		/// its label, choice labels and masking come from PreferenceText. When the container
		/// creates no control, nothing is recorded and no hint is added.
		/// </summary>
		private void addSetting(NodeViewSpec container, string group, ICommBase item)
		{
			IViewSpec control = container.AddChildViewSpec(item, true);
			if (control == null)
				return;

			control.BuddyId = GUID;
			control.Label = PreferenceText.Label(group, item.Name);
			if (control is ChoiceViewSpec)
			{
				string choiceLabelsString = PreferenceText.ChoiceLabels(group, item.Name);
				if (choiceLabelsString != null)
				{
					var choiceSpec = (ChoiceViewSpec)control;
					choiceSpec.ChoiceLabels = choiceLabelsString;
				}
			}
			else if (control is StringViewSpec)
			{
				var stringSpec = (StringViewSpec)control;
				stringSpec.Masked = PreferenceText.Secret(group, item.Name);
			}

			var i = item as IntegerComm;
			var d = item as DoubleComm;
			// A range pinned to its value leaves nothing to choose: value 5 with min 5 and max 5
			// disables the control, while min 0 and max 10 does not.
			if ((i != null && i.Value == i.RangeMin && i.Value == i.RangeMax) ||
				(d != null && d.Value == d.RangeMin && d.Value == d.RangeMax))
			{
				control.Enabled = false;
			}

			m_settingGroups.Add(new KeyValuePair<IViewSpec, string>(control, group));

			var hint = PreferenceText.Hint(group, item.Name);
			if (hint != null)
			{
				container.Add(new NoteViewSpec() { Name = item.Name + " hint", Kind = "Hint", Label = hint });
			}
		}

		public override void InitializeSpec(ICommContext context, bool recurse)
		{
			base.InitializeSpec(context, recurse);
		}

		/// <summary>
		/// The dialog builds no child view directly from a data item; pages and settings come only
		/// from RebuildPreferencesViewSpec.
		/// </summary>
		public override IViewSpec AddChildViewSpec(ICommBase data, bool recurse)
		{
			return null;
		}
		#endregion Functions
    }
}
