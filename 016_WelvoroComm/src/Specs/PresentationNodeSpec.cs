/*
 * Adds persisted state fields to GuiSpec: change type, state, sorting action, last change time and
 * revision. It also adds a dependency hierarchy stored as one parent GUID and a list of child
 * GUIDs. ChildDependencies exposes the child list as one comma-joined string for storage.
 * Dependents and Progenitor resolve the GUIDs to spec objects through SearchManager in the current
 * context on every read. AddSideChild, SetSideParent and GetSideParent connect this hierarchy to
 * the side-hierarchy calls under the group name "Dependency Hierarchy", and the lifecycle
 * overrides only forward to the base class.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Specs
{
	public class PresentationNodeSpec : GuiSpec, IPresentationNodeSpec
	{
		/// <summary>
		/// GUIDs of child dependencies. The add methods and the Dependents setter keep out
		/// duplicates, but a string given to ChildDependencies is taken as split.
		/// </summary>
		private List<string> m_dependencies;
		private string m_dependencyParent;

		private PresentationSpecChangeType m_presentationSpecChange;
		private PresentationSpecStateType m_presentationSpecState;
		private string m_sortAction;
		private DateTime m_lastChanged;
		private int m_changeRevision;

		[StateProperty(FieldTypes.String50)]
		[Category("PresentationNodeSpec")]
		[Description("")]
		public virtual PresentationSpecChangeType PresentationSpecChange
		{
			get { return m_presentationSpecChange; }
			set { m_presentationSpecChange = value; }
		}
		
		[StateProperty(FieldTypes.String50)]
		[Category("PresentationNodeSpec")]
		[Description("")]
		public virtual PresentationSpecStateType PresentationSpecState
		{
			get { return m_presentationSpecState; }
			set { m_presentationSpecState = value; }
		}
		
		[StateProperty(FieldTypes.String50)]
		[Category("PresentationNodeSpec")]
		[Description("")]
		public virtual string SortingAction
		{
			get { return m_sortAction; }
			set { m_sortAction = value; }
		}
		
		[StateProperty(FieldTypes.Date)]
		[Category("PresentationNodeSpec")]
		[Description("")]
		public virtual DateTime LastChanged
		{
			get { return m_lastChanged; }
			set { m_lastChanged = value; }
		}
		
		[StateProperty(FieldTypes.Integer)]
		[Category("PresentationNodeSpec")]
		[Description("")]
		public virtual int RevisionNumber
		{
			get { return m_changeRevision; }
			set { m_changeRevision = value; }
		}

		[SideParent("Dependency Hierarchy")]
		[StateProperty(FieldTypes.String50)]
		public string DependencyParent
		{
			get { return m_dependencyParent; }
			set
			{
				string oldValue = m_dependencyParent;
				m_dependencyParent = value;
				// Raises the change notification with the previous and the new value, even when
				// the two are equal.
				invokePropertyChange("DependencyParent", oldValue, m_dependencyParent);
			}
		}

		[SideChildren("Dependency Hierarchy")]
		[StateProperty(FieldTypes.Text)]
		public virtual string ChildDependencies
		{
			get { return StringUtilities.JoinByComma(m_dependencies); }
			set
			{
				// A null string empties the existing list in place. Any other value replaces the
				// list with the comma-split parts.
				if (value == null)
				{
					m_dependencies.Clear();
					return;
				}
				m_dependencies = StringUtilities.SplitByComma(value);
			}
		}

		public List<IPresentationNodeSpec> Dependents
		{
			get
			{
				List<IPresentationNodeSpec> tempList = new List<IPresentationNodeSpec>();
				foreach (string guid in m_dependencies)
				{
					// Each GUID is looked up again on every read, so each read builds a new list.
					// Whatever the lookup returns for a GUID is added, which keeps this list the
					// same length as the GUID list.
					IPresentationNodeSpec spec = SearchManager.Instance.GetGuidById<IPresentationNodeSpec>(guid, CurrentContext);
					tempList.Add(spec);
				}
				return tempList;
			}
			set
			{
				// Setting keeps only the GUIDs of the given specs.
				m_dependencies = new List<string>();
				if (value == null)
					return;
				foreach (IPresentationNodeSpec spec in value)
				{
					// Null specs are skipped and a repeated GUID is kept once. For example, specs
					// A, null, A give a list holding only A's GUID.
					if (spec != null && !m_dependencies.Contains(spec.GUID))
						m_dependencies.Add(spec.GUID);
				}
			}
		}

		/// <summary>
		/// The spec whose GUID is DependencyParent, looked up on every read.
		/// </summary>
		public IPresentationNodeSpec Progenitor
		{
			get
			{
				if (string.IsNullOrEmpty(m_dependencyParent))
					return null;
				return SearchManager.Instance.GetGuidById<IPresentationNodeSpec>(m_dependencyParent, CurrentContext);
			}
			// Goes through DependencyParent so that setting the progenitor raises the same change
			// notification. A null spec clears the parent.
			set { DependencyParent = value != null ? value.GUID : null; }
		}

		private IObjectItemInfo m_dataItem;
		private IObjectItemInfo m_infoItem;

		public IObjectItemInfo DataItem
		{
			get { return m_dataItem; }
			set { m_dataItem = value; }
		}

		public IObjectItemInfo InfoItem
		{
			get { return m_infoItem; }
			set { m_infoItem = value; }
		}
		
		public PresentationNodeSpec()
		{
			m_dependencies = new List<string>();
		}

		public override void InitializeSpec(ICommContext context, bool recurse)
		{
			base.InitializeSpec(context, recurse);
		}

		public override void Play(ICommContext context, bool recurse)
		{
			base.Play(context, recurse);
		}

		public override void BuildSpec(ICommContext context, bool recurse)
		{
			base.BuildSpec(context, recurse);
		}

		public override void UpdateSpec(ICommContext context, bool recurse)
		{
			base.UpdateSpec(context, recurse);
		}

		public override void  HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			base.HandleCommandEvent(sender, args);
		}

		#region Methods

		[LaunchableMethod("Presentation")]
		[SideChildren("Dependency Hierarchy")]
		public virtual void AddChildDependency(string guid)
		{
			// Adds the GUID only once. There is no check that it names an existing spec.
			if (!m_dependencies.Contains(guid))
			{
				m_dependencies.Add(guid);
			}
		}

		[LaunchableMethod("Dependency")]
		public virtual void RemoveChildDependency(string guid)
		{
			// Removes the first occurrence of the GUID. A GUID not in the list is ignored.
			m_dependencies.Remove(guid);
		}

		#endregion

		#region ISideHierarchy Methods

		[LaunchableMethod("Dependency")]
		public override void AddSideChild(string group, ISideHierarchy child)
		{
			// Accepts only presentation node specs with a non-empty name in the dependency group.
			// Calls for any other group do nothing.
			if (group == "Dependency Hierarchy" && child is IPresentationNodeSpec && !string.IsNullOrEmpty(child.Name) && !m_dependencies.Contains(child.GUID))
			{
				m_dependencies.Add(child.GUID);
			}
		}

		[LaunchableMethod("Dependency")]
		public override void SetSideParent(string group, ISideHierarchy parent)
		{
			if (group == "Dependency Hierarchy" && parent is IPresentationNodeSpec && !string.IsNullOrEmpty(Name))
			{
				// The child registers itself by calling the parent's AddSideChild. This spec's own
				// DependencyParent is not changed here.
				parent.AddSideChild(group, this);
			}
		}

		[LaunchableMethod("Dependency")]
		public override ISideHierarchy GetSideParent(string group, ICommContext context)
		{
			if (group == "Dependency Hierarchy")
			{
				// Unlike Progenitor, this passes DependencyParent to the lookup even when it is
				// null or empty, and it uses the given context rather than CurrentContext.
				return SearchManager.Instance.GetGuidById<IPresentationNodeSpec>(DependencyParent, context);
			}
			return null;
		}

		#endregion

		#region IEnumerable

		/// <summary>
		/// Hides the base GetEnumerator with new and forwards to it, so calls through either type
		/// reach the base enumerator.
		/// </summary>
		public new IEnumerator GetEnumerator()
		{
			return base.GetEnumerator();
		}

		#endregion
	}
}
