/*
 * Browses the children of container data. GetRawObjects collects the children of each
 * IContainerComm that GetData returns, filtered by BrowsableObjectTypes, and GetRawData flattens
 * them into type and name pairs. Rebuild replaces the spec's triggers with a single checked
 * trigger that activates this spec's own path. Activate removes every child view spec and adds a
 * new one for the object at SelectedIndex, then rebuilds it and applies its values.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class ContainerBrowserViewSpec : NodeViewSpec, IContainerBrowserViewSpec
	{
		/// <summary>
		/// The setter writes m_selectedIndex directly without calling the base setter, while the
		/// getter reads through the base.
		/// </summary>
		public override int SelectedIndex
		{
			get
			{
				return base.SelectedIndex;
			}
			set
			{
				m_selectedIndex = value;
			}
		}

		private List<string> m_browsableObjects;

		[Category("ContainerBrowser")]
		[Description("List of browsable object types.")]
		[StateProperty(FieldTypes.StringList | FieldTypes.StringList)]
		public List<string> BrowsableObjectTypes
		{
			get { return m_browsableObjects; }
			set { m_browsableObjects = value; }
		}
		
		private bool m_canSelectType;
		
		[StateProperty(FieldTypes.Boolean | FieldTypes.Boolean)]
		[Category("ContainerBrowser")]
		[Description("If true, show the type combo.")]
		public virtual bool CanSelectType
		{
			get { return m_canSelectType; }
			set { m_canSelectType = value; }
		}
		

		public ContainerBrowserViewSpec()
			: base()
		{
			m_type = ControlTypes.ContainerBrowser;
			m_browsableObjects = new List<string>();
			m_canSelectType = true;
		}

		public virtual List<ICommBase> GetRawObjects(ICommContext context)
		{
			List<ICommBase> found = new List<ICommBase>();

			List<ICommBase> datas = GetData(context);

			if(datas != null && datas.Count > 0)
			{
				foreach(ICommBase container in datas)
				{
                    if (container is IContainerComm)
                    {
                        IContainerComm comm = (IContainerComm)container;
                        foreach (ICommBase child in comm)
                        {
                            // A null or empty type list lets every child through; otherwise the
                            // child's Type must appear in the list.
                            if (BrowsableObjectTypes == null || BrowsableObjectTypes.Count == 0 || BrowsableObjectTypes.Contains(child.Type))
                            {
                                found.Add(child);
                            }
                        }
                    }
				}
			}

			return found;
		}

		/// <summary>
		/// Returns a flat array that alternates type and name, so two children give [type1, name1,
		/// type2, name2].
		/// </summary>
		public object[] GetRawData(ICommContext context)
		{
			List<object> rawData = new List<object>();
			foreach (ICommBase comm in GetRawObjects(context))
			{
				rawData.Add(comm.Type);
				rawData.Add(comm.Name);
			}
			return rawData.ToArray();
		}

		public override void Rebuild(ICommContext context, bool recurse)
		{
			const string CommandNameActivateContainerBrowser = "Activate Container Browser";

			//
			// remove the existing triggers
			//
			foreach (ICommandBase trigger in this.Triggers)
			{
				Remove(trigger);
			}

			// The single new activate action targets this spec's own Path.
			ActionActivateSpec activateSpec = new ActionActivateSpec();
			activateSpec.Name = CommandNameActivateContainerBrowser;
			activateSpec.TargetPaths = Path;

			List<ICommandBase> actions = new List<ICommandBase>();
			actions.Add(activateSpec);

			AddCheckedTrigger(actions);

			// Passes false for recurse whatever the caller asked, so child views are not rebuilt
			// here; Activate rebuilds the child it adds.
			base.Rebuild(context, false);
		}

		public override void Activate(ICommContext context, bool recurse)
		{
			//
			List<ICommBase> datas = GetRawObjects(context);

			foreach (IViewSpec view in GetCommChildren<IViewSpec>(false))
			{
				Remove(view);
			}

			// An index outside 0 to Count-1, such as -1 or a value left over from a longer list,
			// leaves the browser with no child view, because the old children were already
			// removed.
			if (SelectedIndex < datas.Count && SelectedIndex >= 0)
			{
				// add new specs
				ICommBase data = datas[SelectedIndex];

				AddChildViewSpec(data, true);

				// rebuild and applyvalues
				List<IViewSpec> newChildren = GetCommChildren<IViewSpec>(false);
				if (newChildren.Count > 0)
				{
					// The last child is taken as the one AddChildViewSpec has just added.
					IViewSpec newChild = newChildren[newChildren.Count - 1];
					newChild.Rebuild(context, true);
					newChild.ApplyValues(context, true);
				}
			}
		}
	}

}
