using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	/// <summary>
	/// Path field whose choices mirror its child view specs, nested to any depth, so a choice can
	/// itself hold choices.
	/// </summary>
	public class PathViewSpec : TextBoxAndButtonViewSpec
	{
		#region Properties

		#region ImageResources
		private string m_imageResources = null;

		[StateProperty(FieldTypes.Text)]
		[Category("PathViewSpec")]
		[Description(".")]
		public virtual string ImageResources { get { return m_imageResources; } set { m_imageResources = value; } }
		#endregion ImageResources

		#endregion Properties

		#region Functions

		/// <summary>
		/// Default Ctor
		/// </summary>
		public PathViewSpec() : base()
		{
			m_type = ControlTypes.Path;
		}

		/// <summary>
		/// Gets a viewspec object item info.
		/// </summary>
		/// <returns>The choice info_ with context.</returns>
		/// <param name="spec">Spec.</param>
		/// <param name="context">Context.</param>
		public virtual ObjectItemInfo GetChoiceInfoForView(IViewSpec spec, ICommContext context)
		{
			ObjectItemInfo info = new ObjectItemInfo();

			info.IsSelectable = spec.Enabled;
			info.ItemDescription = spec.Description;
			// The spec's selected index is carried over as the item image.
			info.ItemImage = spec.SelectedIndex;
			info.ItemLabel = spec.Label;
			info.ItemPath = spec.DataPath;

			// Recurses into each child's own children, so the returned tree has the same shape as
			// the view spec tree. Grid cells are left out at every level.
			foreach (NullProxyViewSpec child in spec.GetCommChildren<NullProxyViewSpec>(false))
			{
				if (!(child is GridCellViewSpec))
				{
					info.Add(GetChoiceInfoForView(child, context));
				}
			}

			return info;
		}

		/// <summary>
		/// Gets the choice info object item info.
		/// </summary>
		/// <returns>A List of the object item info.</returns>
		/// <param name="context">Context.</param>
		public virtual List<ObjectItemInfo> GetChoiceInfo(ICommContext context)
		{
			List<ObjectItemInfo> list = new List<ObjectItemInfo>();

			// Only direct children become top-level choices; deeper levels are filled by
			// GetChoiceInfoForView. With no children the list is empty.
			foreach (NullProxyViewSpec child in GetCommChildren<NullProxyViewSpec>(false))
			{
				if (!(child is GridCellViewSpec))
				{
					list.Add(GetChoiceInfoForView(child, context));
				}
			}

			return list;
		}
		#endregion Functions
	}
}
