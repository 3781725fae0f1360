/*
 * Context menu view spec that holds a position, a menu type and a Manual flag. When Manual is set,
 * Rebuild adds a right-mouse-release trigger that activates the spec by its Name, before the base
 * rebuild runs. Activate and Play never recurse into children, and setPropertyValue accepts a
 * Point given as text in the form "x,y".
 */
using System;
using System.Drawing;
using System.Reflection;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class ContextMenuViewSpec : NodeViewSpec, IContextMenuViewSpec
	{
		private System.Drawing.Point m_position;

		[StateProperty(FieldTypes.Integer | FieldTypes.Text)]
		[System.ComponentModel.Category("ContextMenuViewSpec")]
		[System.ComponentModel.Description("This is the current position of the menu.")]
		public System.Drawing.Point Position
		{
			get { return m_position; }
			set { m_position = value; }
		}

		private ContextMenuType m_menuType;
		[StateProperty(FieldTypes.Integer | FieldTypes.Text)]
		[System.ComponentModel.Category("ContextMenuViewSpec")]
		[System.ComponentModel.Description("This determines is position is changeable.")]
		public ContextMenuType MenuType
		{
			get { return m_menuType; }
			set { m_menuType = value; }
		}

		private bool m_manualHandling;
		[StateProperty(FieldTypes.Boolean | FieldTypes.Boolean)]
		[System.ComponentModel.Category("ContextMenuViewSpec")]
		[System.ComponentModel.Description("If true, then don't automatically handle the menu.")]
		public bool Manual
		{
			get { return m_manualHandling; }
			set { m_manualHandling = value; }
		}

		public ContextMenuViewSpec()
			: base()
		{
			m_type = ControlTypes.ContextMenu;
			m_position = new System.Drawing.Point(0, 0);
		}

		public override void Rebuild(Welvoro.Comm.Context.ICommContext context, bool recurse)
		{
			if (this.Manual)
			{
				Welvoro.Comm.Gui.Actions.ActionActivateSpec activateSpec = new Welvoro.Comm.Gui.Actions.ActionActivateSpec();
				// The activate action finds this spec through its Name.
				activateSpec.TargetPaths = this.Name;

				System.Collections.Generic.List<Welvoro.Comm.Commands.ICommandBase> actions = new System.Collections.Generic.List<Welvoro.Comm.Commands.ICommandBase>();
				actions.Add(activateSpec);

				// The trigger is added on each Rebuild while Manual is true, before the base
				// rebuild runs.
				AddMouseActionTrigger(MouseActions.RightRelease, actions);
			}

			base.Rebuild(context, recurse);
		}

		public override void Activate(Welvoro.Comm.Context.ICommContext context, bool recurse)
		{
			// Ignores recurse and passes false, so child specs are not activated together with the
			// menu.
			base.Activate(context, false);
		}

		public override void Play(Welvoro.Comm.Context.ICommContext context, bool recurse)
		{
			base.Play(context, false);
		}
		
		public override void HandleCommandEvent(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
		{
			base.HandleCommandEvent(sender, args);
		}
		
		/// <summary>
		/// Converts a Point property supplied as text: "10,20" becomes Point(10, 20). A string that
		/// does not split into exactly two parts is ignored and the property keeps its value, and
		/// non-numeric parts make int.Parse throw. Non-string values are set as given, and all
		/// other properties go to the base.
		/// </summary>
		protected override void setPropertyValue(PropertyInfo info, object value)
		{
			if (info.PropertyType == typeof(System.Drawing.Point))
			{
				if (value is string)
				{
					string[] values = ((string)value).Split(',');
					if (values.Length == 2)
					{
						System.Drawing.Point pt = new System.Drawing.Point(int.Parse(values[0]), int.Parse(values[1]));
						info.SetValue(this, pt, null);
					}
				}
				else
				{
					info.SetValue(this, value, null);
				}
			}
			else
			{
				base.setPropertyValue(info, value);
			}
		}

	}
}
