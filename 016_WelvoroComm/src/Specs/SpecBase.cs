/*
 * Abstract base for specs that stores a label and a data path and runs three lifecycle passes:
 * BuildSpec, InitializeSpec and UpdateSpec. Each pass records its name in m_methodsRun and calls a
 * protected hook that subclasses override. When recurse is true, the pass then repeats on every
 * direct ISpecBase child, giving a depth-first walk.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Specs
{
	/// <summary>
	/// Spec Base
	/// </summary>
	/// <remarks>
	/// Every Spec has a guid
	/// </remarks>
	public abstract class SpecBase : CommandBase, ISpecBase
	{
		#region Fields

		protected string m_label;
		/// <summary>
		/// Describes the BaseSpec element
		/// </summary>
		/// <remarks>
		///  b path is of the format
		/// gui/
		/// slash separated
		/// label is the name
		/// </remarks>
		protected string m_path;
		/// <summary>
		/// Describes the object BaseSpec by default. This is what the model uses to fill in stuff
		/// </summary>
		protected string m_propertyName;

		/// <summary>
		/// The methods run
		/// </summary>
		protected List<string> m_methodsRun;

		/// <summary>
		/// Set only by the DataPath setter. It is true when either GUID check accepts the path.
		/// </summary>
		protected bool m_isDataPathAGuid;

		#endregion

		#region Properties

		[Category("SpecBase")]
		[Description("Label of the object")]
		[StateProperty(FieldTypes.Text)]
		public string Label
		{
			get 
			{
				return m_label;
			}
			set
			{
				m_label = value;
			}
		}

		[StateProperty(FieldTypes.Text)]
		[Category("SpecBase")]
		[Description("Path to the data")]
		public virtual string DataPath
		{
			get
			{
				return m_path;
			}
			set
			{
				m_path = value;
				// GuidComm.HasGuid is tried first, and GuidPath.IsValidGuid only when that fails,
				// so either check alone marks the path as a GUID.
				m_isDataPathAGuid = GuidComm.HasGuid(m_path);
				if (!m_isDataPathAGuid)
					m_isDataPathAGuid = GuidPath.IsValidGuid(value);
			}
		}
		#endregion
		
		public SpecBase()
		{
			m_label = string.Empty;
			m_propertyName = string.Empty;
			m_methodsRun = new List<string>();
		}

		[LaunchableMethod("SystemBase")]
		public virtual void InitializeSpec(ICommContext context, bool recurse)
		{
			m_methodsRun.Add("InitializeSpec");
			// A count of 1 means no pass, BuildSpec included, has run on this spec before. The
			// warning therefore flags initialization without a prior build, but initialization
			// still goes ahead.
			if (m_methodsRun.Count == 1)
				context.CurrentApplication.GetMessageLibrary().AddWarning("Spec initialized before being built", "Spec initialized before being built.\n" + Path + "/" + Name, context);
			initializeSpec(context);

			if (recurse == false)
				return;

			foreach (ISpecBase spec in this.GetCommChildren<ISpecBase>(false))
			{
				spec.InitializeSpec(context, recurse);
			}
		}
		
		[LaunchableMethod("SystemBase")]
		public virtual void BuildSpec(ICommContext context, bool recurse)
		{
			m_methodsRun.Add("BuildSpec");
			buildSpec(context);
			// buildChildSpecs runs after this spec's own buildSpec and before the recursive
			// BuildSpec calls on existing children.
			buildChildSpecs(context);

			if (recurse == false)
				return;

			foreach (ISpecBase spec in this.GetCommChildren<ISpecBase>(false))
			{
				spec.BuildSpec(context, recurse);
			}
		}

		[LaunchableMethod("SystemBase")]
		public virtual void UpdateSpec(ICommContext context, bool recurse)
		{
			m_methodsRun.Add("UpdateSpec");
			updateSpec(context);

			if (recurse == false)
				return;

			// Each child gets the same recurse flag, so a true value updates the whole subtree
			// parent-first.
			foreach (ISpecBase spec in this.GetCommChildren<ISpecBase>(false))
			{
				spec.UpdateSpec(context, recurse);
			}
		}


		protected virtual void initializeSpec(ICommContext context)
		{ }

		protected virtual void buildSpec(ICommContext context)
		{ }
		

		protected virtual void buildChildSpecs(ICommContext context)
		{ }

		protected virtual void updateSpec(ICommContext context)
		{ }
		
	}
}
