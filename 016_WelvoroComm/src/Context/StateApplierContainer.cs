/*
 * Records property values from a tree of comm objects and later writes them back onto a tree with
 * the same child names. StateApplierContainer holds property entries, nested containers, test
 * groups and command groups. UpdateStateApplier copies values and versions out of a target, and
 * ApplyState writes them back, descending into children that share a name with a nested container.
 * The version maps that UpdateStateApplier fills let the two GetXWithDifferentVersion methods
 * report what moved since, until ResetVersionData clears them. StateApplierTestGroup gates
 * applying on its single "Test" expression, StateApplierTestRoot requires all of its groups to
 * match, and StateApplierTest builds those expressions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Utils;
namespace Welvoro.Comm.Context {
	/// <summary>
	/// This is a container which applies properties to the objects
	/// that are attached via <c>AttachAppliers</c>.  It also has children which are appliers for the children of the commobj (that should have the same naming schema.
	/// </summary>
	public class StateApplierContainer : ContainerComm, IStateApplierContainer {
		#region Properties
		protected string m_runAt;

		/// <summary>
		/// This is the event that the children should run at by default
		/// </summary>
		[StateProperty(FieldTypes.String255)]
		public virtual string RunAt {
			get {
				return m_runAt;
			}
			set {
				this.m_runAt = value;
			}
		}
		#endregion

		/// <summary>
		/// Keyed by applier child name; holds the target's whole Version as a string at the time
		/// UpdateStateApplier last visited that child.
		/// </summary>
		private Dictionary<string, string> m_childNameToVersion;
		/// <summary>
		/// Keyed by PropertyName; holds the per-property version last read by UpdateStateApplier,
		/// recorded only for non-negative versions.
		/// </summary>
		private Dictionary<string, int> m_propertyNameToVersion;
		private Stack<DateTime> m_successes;
		public Stack<DateTime> Hits {
			get {
				return this.m_successes;
			}
		}

		public StateApplierContainer() {
			this.m_childNameToVersion = new Dictionary<string, string>();
			this.m_propertyNameToVersion = new Dictionary<string, int>();
			this.m_successes = new Stack<DateTime>();
		}

		/// <summary>
		/// Counters shown by GetDebugTreeDisplay; ApplyState bumps m_numApplied on every call, even
		/// when the tests then block the apply.
		/// </summary>
		private int m_numApplied;
		private int m_numMerged;

		/// <summary>
		/// When two StateAppliers are merged and two have the same name
		/// their children are added in optimally.
		/// </summary>
		/// <param name="applier"></param>
		public void Merge(IStateApplierContainer applier) {
			// Counted before the name check, so a merge rejected for a name mismatch is still
			// counted.
			this.m_numMerged++;
			List<IStateApplierJump> toReset = new List<IStateApplierJump>();
			if (applier.Name != this.Name) {
				return;
			}

			// Per incoming child: a missing name gets a duplicate added, a nested container is
			// merged recursively, and anything else is overwritten by a duplicate of the incoming
			// child, so the incoming side wins.
			foreach (ICommBase comm in applier) {
				ICommBase temp = this[comm.Name];
				if (comm is IStateApplierJump) {
					((IStateApplierJump)comm).GetNextToApply();
				}
				if (!this.Contains(comm.Name)) {
					this.Add(comm.Duplicate(comm.Name));
				} else if (comm is IStateApplierContainer) {
					((IStateApplierContainer)this[comm.Name]).Merge((IStateApplierContainer)comm);
				} else {
					this[comm.Name] = comm.Duplicate(comm.Name);
				}

				// The State is set on the incoming child's applier, not on the duplicate stored
				// here.
				if (comm is IStateApplierUser) {
					((IStateApplierUser)comm).StateApplier.State = this.State;
				}
			}
		}


		[LaunchableMethod("Container")]
		public override bool CanAddObject(ICommBase itemComm) {
			// Only these four applier kinds may become children; plain comm objects are refused.
			return (itemComm is IStateApplierContainer || itemComm is IStateApplierTestGroup || itemComm is IStateApplierProperty || itemComm is IStateApplierCommandGroup);
		}

		[LaunchableMethod("Applier")]
		public virtual void AddApplierProperty(string name, string val, int version) {
			// Name and PropertyName are both set to the given name, so the property is found by
			// the same key it is applied to.
			IStateApplierProperty prop = new StateApplierProperty();
			prop.Name = name;
			prop.PropertyName = name;
			prop.PropertyValue = val;
			prop.PropertyVersion = version;
			this.Add(prop);
		}

		/// <summary>
		/// Does nothing when the name is absent or names something other than a command group.
		/// </summary>
		public virtual void RunCommands(string name, ICommBase caller, ICommContext context) {
			ICommBase potential;
			if (this.Contains(name)) {
				potential = this[name];
				if (potential is IStateApplierCommandGroup) {
					((IStateApplierCommandGroup)potential).Run(caller, context);
				}
			}
		}

		/// <summary>
		/// This sets the state of each attacher with the given state that is with
		/// each access that is not an applier.  If the it is an applier then
		/// this function will get its state and look for its corresponding applier here
		/// and then attach that.
		/// </summary>
		/// <param name="comm"></param>
		/// <param name="recurse">Whether we should recurse into the comm's children</param>
		/// <param name="context"></param>
		public virtual void AttachApplier(IStateApplierUser comm, bool recurse, ICommContext context) {
			// Direct children only; a child picks up the State of the nested container of the same
			// name here, and a same-named property entry is ignored.
			foreach (IStateApplierUser user in comm.GetCommChildren<IStateApplierUser>(false)) {
				if (this.Contains(user.Name)) {
					if (this[user.Name] is IStateApplierContainer) {
						user.StateApplier.State = this[user.Name].State;
						if (recurse) {
							// With recurse, the child's own applier continues the attach on the
							// child's children, so the walk follows the object tree rather than
							// this applier tree.
							user.StateApplier.AttachApplier(user, true, context);
						}
					}
				}
			}
			// Jump children are resolved through GetNextToApply, and the object it returns is
			// attached by the same rules as a direct child.
			foreach (IStateApplierJump jump in comm.GetCommChildren<IStateApplierJump>(false)) {
				if (jump.GetNextToApply() is IStateApplierUser) {
					IStateApplierUser user = (IStateApplierUser)jump.GetNextToApply();
					if (this.Contains(user.Name)) {
						if (this[user.Name] is IStateApplierContainer) {
							user.StateApplier.State = this[user.Name].State;
							if (recurse) {
								user.StateApplier.AttachApplier(user, true, context);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// This function runs throught he state applier children and updates their states
		/// and puts the children states to where they should be.
		/// </summary>
		/// <param name="context"></param>
		/// <param name="target"></param>
		public virtual void UpdateStateApplier(ICommContext context, ICommBase target) {
			// Only IGuidComm targets have their nested containers and versions captured; any other
			// target only has its property values refreshed below.
			if (target is IGuidComm) {
				IGuidComm targetGuid = (IGuidComm)target;
				foreach (IStateApplierContainer applier in this.GetCommChildren<IStateApplierContainer>(false)) {
					string version;
					string name = applier.Name;
					if (targetGuid.Contains(applier.Name)) {
						// The target's own Version is stored for every matching child name. For
						// example, with the target at version 7, children "A" and "B" both record
						// "7".
						version = targetGuid.Version.ToString();
						this.m_childNameToVersion[name] = version;
						applier.UpdateStateApplier(context, ((IContainerComm)targetGuid)[name]);
					}
				}

				// After capture, the target's applier is given this container's State, so it
				// follows this applier from now on.
				if (target is IStateApplierUser) {
					((IStateApplierUser)target).StateApplier.State = this.State;
				}
			}

			foreach (IStateApplierProperty prop in this.GetCommChildren<IStateApplierProperty>(false)) {
				if (target is IGuidComm) {
					IGuidComm targetGuild = (IGuidComm)target;
					// A null value leaves both the stored value and the recorded version
					// untouched.
					object val = targetGuild.GetPropertyOrAtomValue(prop.PropertyName);
					if (val != null) {
						prop.PropertyValue = val.ToString();
						int version = targetGuild.GetPropertyVersion(prop.PropertyName);
						// A negative version is not recorded, so GetPropertiesWithDifferentVersion
						// keeps listing that property.
						if (version >= 0) {
							this.m_propertyNameToVersion[prop.PropertyName] = version;
						}
					}
				} else {
					object val = target.GetProperty(prop.PropertyName);
					if (val != null) {
						prop.PropertyValue = val.ToString();
					}
				}
			}
		}

		/// <summary>
		/// This is where you can put this object into a certain state dependent upon
		/// the state of the <c>ICommBase</c> object stored in the object.
		/// </summary>
		/// <param name="context"></param>
		/// <param name="obj"></param>
		/// <param name="recurse"></param>
		public virtual void ApplyState(ICommContext context, ICommBase obj, bool recurse) {
			this.m_numApplied++;

			// The base applyTests runs every test group against obj and always returns true;
			// StateApplierTestGroup overrides it so that a false test skips the whole apply.
			if (this.applyTests(context, obj)) {
				bool changed = false;

				// Properties are written before children are visited, and the children-changed
				// callback fires before the object-updated one.
				this.applyProperties(context, obj, ref changed);

				if (recurse && obj is IContainerComm) {
					bool childChanged = false;
					this.recurseChildrenApplyState(context, (IContainerComm)obj, ref childChanged);
					if (childChanged) {
						if (obj is IStateApplierUser) {
							((IStateApplierUser)obj).StateApplierChildrenChanges(this, context);
						}
					}
				}

				// Only changes from this object's own property entries lead to
				// StateApplierObjectUpdated; child applies are reported separately.
				if (changed) {
					if (obj is IStateApplierUser) {
						((IStateApplierUser)obj).StateApplierObjectUpdated(this, context);
					}
				}
			}
		}

		/// <summary>
		/// It might be more optimized to just pass this to something.
		/// </summary>
		/// <param name="context"></param>
		/// <param name="obj"></param>
		protected virtual bool applyPruning(ICommContext context, ICommBase obj) {
			foreach (IStateApplierTestGroup group in this.GetCommChildren<IStateApplierTestGroup>(false)) {
				group.ApplyState(context, obj, true);
			}

			return true;
		}

		/// <summary>
		/// This is where the test groups are applied to the object.
		/// </summary>
		/// <param name="context"></param>
		/// <param name="obj"></param>
		protected virtual bool applyTests(ICommContext context, ICommBase obj) {
			foreach (IStateApplierTestGroup group in this.GetCommChildren<IStateApplierTestGroup>(false)) {
				group.ApplyState(context, obj, true);
			}

			return true;
		}

		/// <summary>
		/// Container objects are compared through their string form and written only when the
		/// string differs.
		/// </summary>
		protected virtual void applyProperties(ICommContext context, ICommBase obj, ref bool changed) {
			foreach (IStateApplierProperty applier in this.GetCommChildren<IStateApplierProperty>(false)) {
				if (obj is IContainerComm) {
					if (StringUtilities.ConvertObjectToString(obj.GetPropertyOrAtomValue(applier.PropertyName, true)) != applier.PropertyValue) {
						((IContainerComm)obj).SetPropertyOrAtomValue(applier.PropertyName, applier.PropertyValue);
						changed = true;
					}
				} else {
					// Once a change has been seen, later properties are set without reading before
					// and after.
					if (changed) {
						obj.SetProperty(applier.PropertyName, applier.PropertyValue);
					} else {
						object valueBefore = obj.GetProperty(applier.PropertyName);
						obj.SetProperty(applier.PropertyName, applier.PropertyValue);
						object valueAfter = obj.GetProperty(applier.PropertyName);
						// Compares the values read before and after the set as objects.
						if (valueBefore != valueAfter) {
							changed = true;
						}
					}
				}
			}
		}

		protected virtual void recurseChildrenApplyState(ICommContext context, IContainerComm cont, ref bool changed) {
			// Test groups are skipped here because applyTests already ran them.
			foreach (IStateApplierContainer applier in this.GetCommChildren<IStateApplierContainer>(false)) {
				if (!(applier is IStateApplierTestGroup) && cont.Contains(applier.Name)) {
					IStateApplierContainer contApplier = applier;
					// A jump found in the object is replaced in the container by whatever it
					// resolves to, so this rewrites the object tree.
					if (cont[applier.Name] is IStateApplierJump) {
						cont[applier.Name] = ((IStateApplierJump)cont[applier.Name]).GetNextToApply();
					}
					if (cont[applier.Name] is IStateApplierUser) {
						((IStateApplierUser)cont[applier.Name]).StateApplier.State = contApplier.State;
						// When the child is an applier user, its own applier takes this child
						// applier's State and does the apply, so the child's overrides of
						// ApplyState run.
						contApplier = ((IStateApplierUser)cont[applier.Name]).StateApplier;
					}
					contApplier.ApplyState(context, cont[applier.Name], true);

					// Every matched child counts as a change, whether or not its properties
					// actually changed.
					changed = true;
				}
			}
		}

		/// <summary>
		/// This will compare old guids versions with new gives version to determine if there were any changes.
		/// </summary>
		/// <param name="comm"></param>
		/// <param name="context"></param>
		public virtual void ResetVersionData(IGuidComm comm, ICommContext context) {
			// Both maps are emptied, so after this call every matched child and every property is
			// reported as different.
			this.m_childNameToVersion.Clear();
			this.m_propertyNameToVersion.Clear();
		}

		public virtual List<string> GetChildrenWithDifferentVersion(IGuidComm comm, ICommContext context) {
			List<string> diffs = new List<string>();
			foreach (IStateApplierContainer child in this.GetCommChildren<IStateApplierContainer>(false)) {
				if (comm.Contains(child.Name)) {
					string name = child.Name;
					string version = comm.Version.ToString();
					// A child counts as different when it has no recorded version or the recorded
					// string differs from comm's current Version. For example, recorded "7"
					// against Version 8 lists it, and so does a child never captured.
					if (!(this.m_childNameToVersion.ContainsKey(name) && this.m_childNameToVersion[name] == version)) {
						diffs.Add(name);
					}
				}
			}
			return diffs;
		}

		public virtual List<string> GetPropertiesWithDifferentVersion(IGuidComm comm, ICommContext context) {
			List<string> diffs = new List<string>();
			foreach (IStateApplierProperty child in this.GetCommChildren<IStateApplierProperty>(false)) {
				// Unlike the child check, this asks comm for each property's own version and
				// compares it with the recorded int.
				if (!this.m_propertyNameToVersion.ContainsKey(child.PropertyName) || (this.m_propertyNameToVersion[child.PropertyName] != comm.GetPropertyVersion(child.PropertyName))) {
					diffs.Add(child.PropertyName);
				}
			}
			return diffs;
		}

		/// <summary>
		/// This function is used when the state of a container determines that this
		/// applier should be the exact one to be applied.  This should return any pre-
		/// determined items.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="context"></param>
		public virtual IStateApplierContainer FindApplier(IStateApplierContainer key, ICommContext context) {
			// The base class has no predetermined applier and returns null.
			return null;
		}

		public override string GetDebugTreeDisplay(Dictionary<string, object> data, ICommContext context) {
			// For example, a container named "Root" applied 3 times and never merged shows "Root
			// A:3, M:0"; one never applied or merged shows just its name.
			if (this.m_numApplied > 0 || this.m_numMerged > 0) {
				return String.Format("{0} A:{1}, M:{2}", this.Name, this.m_numApplied, this.m_numMerged);
			} else {
				return this.Name;
			}
		}
	}

	//////////////////////////////////////////////////////////////

	/// <summary>
	/// This property is about the state of the apply that the attached
	/// comm/document should be.
	/// </summary>
	public class StateApplierProperty : CommBase, IStateApplierProperty {
		#region Properties
		/// <summary>
		/// One stored name/value/version triple that ApplyState writes onto an object and
		/// UpdateStateApplier refreshes from one.
		/// </summary>
		protected string m_propertyName;
		[StateProperty(FieldTypes.String50)]
		[System.ComponentModel.Category("StateApplierProperty")]
		[System.ComponentModel.Description("Name of the object")]
		public virtual string PropertyName {
			get {
				return m_propertyName;
			}
			set {
				this.m_propertyName = value;
			}
		}

		protected string m_propertyValue;
		[StateProperty(FieldTypes.Text)]
		[System.ComponentModel.Category("StateApplierProperty")]
		[System.ComponentModel.Description("Value of the property.")]
		public virtual string PropertyValue {
			get {
				return m_propertyValue;
			}
			set {
				this.m_propertyValue = value;
			}
		}

		protected int m_propertyVersion;
		[StateProperty(FieldTypes.Integer)]
		[System.ComponentModel.Category("StateApplierProperty")]
		[System.ComponentModel.Description("Version of the property.")]
		public virtual int PropertyVersion {
			get {
				return m_propertyVersion;
			}
			set {
				this.m_propertyVersion = value;
			}
		}
		#endregion

		public override string GetDebugTreeDisplay(Dictionary<string, object> data, ICommContext context) {
			// For example, "Width=10 (2)".
			return $"{PropertyName}={PropertyValue} ({PropertyVersion})";
		}

	}

	//////////////////////////////////////////////////////

	public class StateApplierTest<T> : ExpressionGroup, IStateApplierTest<T> where T : IDocumentComm {
		[LaunchableMethod("Container")]
		public override bool CanAddObject(ICommBase itemComm) {
			// A test holds expressions only; its condition is built by the helpers below.
			return (itemComm is IExpressionBase);
		}

		public StateApplierTest() { }

		public virtual void AddPropertyTest(T comm, string property) {
			// Each builder replaces Left, so a test holds one condition at a time: an equality of
			// the property name against the value captured now.
			this.Left = new ExpressionEqual();
			((ExpressionEqual)Left).Left = new ExpressionValue()
			{
				Value = property
			};
			((ExpressionEqual)Left).Right = new ExpressionValue()
			{
				Value = (string)comm.GetPropertyOrAtomValue(property, true)
			};
		}
		/// <summary>
		/// Container objects are read through GetPropertyOrAtomValue with its true flag; other
		/// objects are read through GetProperty and converted with ToString.
		/// </summary>
		public virtual void AddPropertyTest(ICommBase comm, string property) {
			this.Left = new ExpressionEqual();
			((ExpressionEqual)Left).Left = new ExpressionValue()
			{
				Value = property
			};
			if (comm is IContainerComm) {
				((ExpressionEqual)Left).Right = new ExpressionValue()
				{
					Value = (string)((IContainerComm)comm).GetPropertyOrAtomValue(property, true)
				};
			} else {
				((ExpressionEqual)Left).Right = new ExpressionValue()
				{
					Value = comm.GetProperty(property).ToString()
				};
			}
		}
		/// <summary>
		/// Same equality shape as AddPropertyTest, but it takes the expected value from the caller
		/// instead of reading an object.
		/// </summary>
		public virtual void ManuallyAddPropertyTest(string property, string propVal) {
			this.Left = new ExpressionEqual();
			((ExpressionEqual)Left).Left = new ExpressionValue()
			{
				Value = property
			};
			((ExpressionEqual)Left).Right = new ExpressionValue()
			{
				Value = propVal
			};
		}

		public virtual void ManuallyAddPropertyTestWithAnyGivenValues(string property, string values, ICommContext context) {
			// Builds an Or of the property name against a value list parsed by ExpressionValueList
			// from the given string.
			this.Left = new ExpressionOr();
			((ExpressionOr)Left).Left = new ExpressionValue()
			{
				Value = property
			};
			((ExpressionOr)Left).Right = new ExpressionValueList()
			{
				Value = values
			};
		}
	}

	public class StateApplierTestGroup<T> : StateApplierContainer, IStateApplierTestGroup<T> where T : IDocumentComm {
		#region Properties
		/// <summary>
		/// Stored and persisted as a state property.
		/// </summary>
		protected StateApplierTestType m_testType;

		[StateProperty(FieldTypes.String50)]
		[System.ComponentModel.Category("Type of apply")]
		[System.ComponentModel.Description("")]
		public virtual StateApplierTestType TestType {
			get {
				return m_testType;
			}
			set {
				this.m_testType = value;
			}
		}

		public IStateApplierTest Test {
			get {
				// Reads the child stored under the fixed key "Test", which the constructor
				// creates.
				return (IStateApplierTest)this["Test"];
			}
			set {
				this["Test"] = value;
			}
		}
		#endregion

		private Stack<CBPair<ICommBase, object>> m_testStack;
		public Stack<CBPair<ICommBase, object>> RecentTests {
			get {
				return this.m_testStack;
			}
		}

		public StateApplierTestGroup() {
			// Every group starts with a "Test" child, so Test and applyTests can index it at once.
			this.Add("Test", new StateApplierTest<T>());
			this.m_testStack = new Stack<CBPair<ICommBase, object>>();
			this.m_recentObjRun = new Dictionary<ICommBase, object>();
		}

		[LaunchableMethod("Container")]
		public override bool CanAddObject(ICommBase itemComm) {
			// Accepts tests in addition to everything a plain applier container accepts.
			return (itemComm is IStateApplierTest) || base.CanAddObject(itemComm);
		}

		public virtual bool IsMatch(ICommBase obj, ICommContext context) {
			// Goes through applyTests, so each match check also pushes onto RecentTests and
			// updates the per-object result.
			return this.applyTests(context, obj);
		}

		public virtual List<IStateApplierTest<T>> GetTests(ICommContext context) {
			return this.GetCommChildren<IStateApplierTest<T>>(false);
		}

		private Dictionary<ICommBase, object> m_recentObjRun;

		protected override bool applyTests(ICommContext context, ICommBase obj) {
			// The test runs on the context alone, with obj used only as the key in the history;
			// the result must be a bool for the cast below.
			object result = this.Test.Execute(context);
			this.m_testStack.Push(new CBPair<ICommBase, object>(obj, result));
			// Keeps only the latest result per object, while the stack keeps every run.
			this.m_recentObjRun[obj] = result;
			return (bool)result;
		}
	}

	public class StateApplierTestRoot<T> : StateApplierContainer, IStateApplierTestRoot<T> where T : Welvoro.Comm.Containers.IDocumentComm {
		protected StateApplierTestType m_testType;

		/// <summary>
		/// Only test groups may be added to a root.
		/// </summary>
		public override bool CanAddObject(ICommBase itemComm) {
			return itemComm is IStateApplierTestGroup;
		}

		public virtual bool IsMatch(ICommBase obj, ICommContext context) {
			// Stops at the first group that fails, so later groups do not run and record nothing;
			// a root with no groups matches everything.
			foreach (IStateApplierTestGroup comm in this.GetCommChildren<IStateApplierTestGroup>(false)) {
				if (!comm.IsMatch(obj, context)) {
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// The two overloads both add the group as a child, one for untyped groups and one for
		/// groups typed to T.
		/// </summary>
		public virtual void AddTestGroup(IStateApplierTestGroup group, ICommContext context) {
			this.Add(group);
		}

		public virtual void AddTestGroup(IStateApplierTestGroup<T> group, ICommContext context) {
			this.Add(group);
		}

		public virtual void RemoveTestGroup(string name, ICommContext context) {
			// Removing a name that is absent does nothing.
			if (this.Contains(name)) {
				this.Remove(this[name]);
			}
		}

		public virtual List<IStateApplierTestGroup<T>> GetTestGroups(ICommContext context) {
			// Returns only the groups typed to T; untyped groups added through the other overload
			// are not listed.
			return this.GetCommChildren<IStateApplierTestGroup<T>>(false);
		}
	}
}
