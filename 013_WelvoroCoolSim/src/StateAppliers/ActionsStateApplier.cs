/*
 * Holds state appliers for actions, and for type groups, as StateApplierContainer subclasses. Each
 * exposes string properties marked with StatePropertyAttribute, and plain fields back them.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Properties;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.ViewSpecs;
using System.Drawing.Drawing2D;


namespace Welvoro.CoolSim.StateAppliers  
{
	/// <summary>
	/// Adds nothing to StateApplierContainer; its constructor only calls the base constructor.
	/// </summary>
	public class ActionsStateApplier : StateApplierContainer
	{
		public ActionsStateApplier() : base()
		{
		}
	}

	/// <summary>
	/// Carries an action's type, its data and the view spec types it accepts, as three text state
	/// properties.
	/// </summary>
	public class ActionStateApplier : StateApplierContainer
	{
		/// <summary>
		/// The ActionType, ActionData and AcceptableViewSpecTypes properties read and write these
		/// three fields. Their setters store any value, null included, without checks.
		/// </summary>
		protected string m_actionType;
		protected string m_actionData;
		protected string m_acceptableViewSpecTypes;

		//class member
		#region ActionsStateApplier Class Members

		//local properties
		#region Local Properties
		[CategoryAttribute("ActionsStateApplier"), DescriptionAttribute("Name of the object"), StatePropertyAttribute(FieldTypes.Text)]
		//the following defines the type of property for state. See CommBase.Cs
		public virtual string ActionType
		{
			get
			{
				return m_actionType;
			}
			set
			{
				m_actionType = value;
			}
		}

		[CategoryAttribute("ActionsStateApplier"), DescriptionAttribute("Name of the object"), StatePropertyAttribute(FieldTypes.Text)]
		//the following defines the type of property for state. See CommBase.Cs
		public virtual string ActionData
		{
			get
			{
				return m_actionData;
			}
			set
			{
				m_actionData = value;
			}
		}

		[CategoryAttribute("ActionsStateApplier"), DescriptionAttribute("Name of the object"), StatePropertyAttribute(FieldTypes.Text)]
		//the following defines the type of property for state. See CommBase.Cs
		public virtual string AcceptableViewSpecTypes
		{
			get
			{
				return m_acceptableViewSpecTypes;
			}
			set
			{
				m_acceptableViewSpecTypes = value;
			}
		}
		#endregion
		#endregion
	}

	/// <summary>
	/// Exposes one string property, TypeGroup, which is stored in m_fullType.
	/// </summary>
	public class TypeGroupStateApplier : StateApplierContainer
	{
		protected string m_fullType;
		/// <summary>
		/// This property is marked FieldTypes.Long while its type is string. Its getter and setter
		/// pass the value straight through.
		/// </summary>
		[CategoryAttribute("TypeGroupStateApplier"), DescriptionAttribute("Name of the object"), StatePropertyAttribute(FieldTypes.Long)]

		public virtual string TypeGroup
		{
			get
			{
				return m_fullType;
			}
			set
			{
				m_fullType = value;
			}
		}
	}
}
