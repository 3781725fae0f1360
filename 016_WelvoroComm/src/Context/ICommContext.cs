/*
 * Declares the context object: references to the current application, package, document, root
 * document, system, node, reporter and data handler, plus a named bag of items. Items come in two
 * kinds, objects typed as ICommBase and plain data typed as object, and each kind has its own add,
 * get, remove and has methods. The file also declares the state-applier contracts: containers that
 * apply stored properties to an object, test groups and roots that decide a match, and users that
 * own an applier. Generic forms narrow the tests to a document type.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Context
{
	/// <summary>
	/// Context is just a defined state of the application that is needed when running any Welvoro process
	/// </summary>
	/// <remarks>
	/// Context is used through out the system.  Most methods have a ICommContext paramater associated with them which they use to call sub methods and to know the context they are running in.
	/// </remarks>
	public interface ICommContext
	{
		IApplicationComm CurrentApplication { get; set; }

		IMainApplicationComm CurrentMainApplication { get; set; }

		IThreadApplicationComm CurrentThreadApplication { get; set; }

		IPackageComm CurrentPackage { get; set; }

		IDocumentComm CurrentDocument { get; set; }
		
		IRootDocumentComm CurrentRootDocument { get; set; }

		IAuthComm CurrentAuthentication { get; set; }

		ISpecSystem CurrentSystem { get; set; }

		ICommBase CurrentNode { get; set; }

		IReporter CurrentReporter { get; set; }

		IPacket DataHandler { get; set; }

		List<string> GetNames();

		List<bool> GetIsObject();

		bool IsObject(string name);

		/// <summary>
		/// HasObject and HasDataItem are separate checks, so an item added with AddDataItem is
		/// looked up through HasDataItem and GetDataItem, and one added with AddObjectItem through
		/// HasObject and GetObject.
		/// </summary>
		bool HasObject(string name);

		void Refresh();

		void Rebuild();

		void AddObjectItem(string name, ICommBase guid);

		void AddDataItem(string name, object obj);

		void RemoveObjectItem(string name);

		void RemoveDataItem(string name);

		object GetDataItem(string name);

		ICommBase GetObject(string name);

		void Merge(ICommContext context);

		bool HasDataItem(string name);

		/// <summary>
		/// Returns a separate ICommContext, while Merge takes another context into this one.
		/// </summary>
		ICommContext Duplicate();

		string ToStringAddGUIDPaths();

		string ToStringUseCacheKeys();
	}

	public interface IStateApplierContainer : IContainerComm
	{
		string RunAt { get; set; }

		void ApplyState(ICommContext context, ICommBase obj, bool recurse);

		void UpdateStateApplier(ICommContext context, ICommBase target);

		void Merge(IStateApplierContainer applier);

		/// <summary>
		/// Each property is added as a name, a string value and an integer version, the same three
		/// fields IStateApplierProperty exposes.
		/// </summary>
		void AddApplierProperty(string name, string val, int version);

		void ResetVersionData(IGuidComm comm, ICommContext context);

		/// <summary>
		/// Both comparisons take an IGuidComm and return names as lists of strings, one list for
		/// children and one for properties.
		/// </summary>
		List<string> GetChildrenWithDifferentVersion(IGuidComm comm, ICommContext context);

		List<string> GetPropertiesWithDifferentVersion(IGuidComm comm, ICommContext context);

		IStateApplierContainer FindApplier(IStateApplierContainer key, ICommContext context);

		void AttachApplier(IStateApplierUser comm, bool recurse, ICommContext context);
	}

	public interface IStateApplierCommandGroup : IContainerComm
	{
		void Run(ICommBase caller, ICommContext context);
	}

	public interface IStateApplierJump : IContainerComm
	{
		ICommBase GetNextToApply();
	}

	public interface IStateApplierProperty : ICommBase
	{
		string PropertyName { get; set; }

		string PropertyValue { get; set; }

		int PropertyVersion { get; set; }
	}

	public interface IStateApplierTest : IExpressionGroup
	{
		void AddPropertyTest(ICommBase comm, string property);

		/// <summary>
		/// This is the test form of the verson that adds properties from creation.
		/// </summary>
		void ManuallyAddPropertyTest(string property, string propVal);

		void ManuallyAddPropertyTestWithAnyGivenValues(string property, string values, ICommContext context);
	}

	public interface IStateApplierTestGroup : IStateApplierContainer
	{
		IStateApplierTest Test { get; set; }

		StateApplierTestType TestType { get; set; }

		bool IsMatch(ICommBase obj, ICommContext context);
	}

	public interface IStateApplierTestRoot : IStateApplierContainer
	{
		/// <summary>
		/// Like a test group, a root answers IsMatch for an object with a bool, and it holds groups
		/// added through AddTestGroup and removed by name through RemoveTestGroup.
		/// </summary>
		bool IsMatch(ICommBase obj, ICommContext context);

		void AddTestGroup(IStateApplierTestGroup group, ICommContext context);

		void RemoveTestGroup(string name, ICommContext context);
	}

	/// <summary>
	/// IStateApplierUser
	/// </summary>
	/// <remarks>
	/// StateAppliers are used to change the state of a given object depending on given constraints
	/// </remarks>
	public interface IStateApplierUser : IContainerComm
	{
		/// <summary>
		/// Tests, properties and the run-at and pull-at settings are held as strings, while
		/// StateApplier is read-only; CreateStateApplier takes recurse and includeEmpty options.
		/// </summary>
		string ApplierTests { get; set; }

		string ApplierProperties { get; set; }

		string AppliersRunAt { get; set; }

		string AppliersPullAt { get; set; }

		IStateApplierContainer StateApplier { get; }

		IStateApplierContainer CreateStateApplier(ICommContext context, bool recurse, bool includeEmpty);

		string GetStateApplierSummary(ICommContext context, bool recurse);

		void StateApplierObjectUpdated(IStateApplierContainer cont, ICommContext context);

		void StateApplierObjectAdded(IStateApplierContainer cont, IStateApplierUser obj, ICommContext context);

		void StateApplierChildrenChanges(IStateApplierContainer cont, ICommContext context);
	}

	public enum StateApplierTestType
	{
		/// <summary>
		/// Values are explicit, so Apply stays 0 and is the default, and the numbers do not shift
		/// if members are reordered.
		/// </summary>
		Apply = 0,
		Prune = 1,
		Find = 2
	}

	public interface IStateApplierTestGroup<T> : IStateApplierTestGroup where T : IDocumentComm
	{
		List<IStateApplierTest<T>> GetTests(ICommContext context);
	}

	public interface IStateApplierTestRoot<T> : IStateApplierTestRoot where T : IDocumentComm
	{
		List<IStateApplierTestGroup<T>> GetTestGroups(ICommContext context);

		/// <summary>
		/// An argument typed as IStateApplierTestGroup&lt;T&gt; binds to this overload rather than
		/// the inherited non-generic AddTestGroup.
		/// </summary>
		void AddTestGroup(IStateApplierTestGroup<T> group, ICommContext context);
	}

	public interface IStateApplierTest<T> : IStateApplierTest where T : IDocumentComm
	{
		/// <summary>
		/// When called on an IStateApplierTest&lt;T&gt; with a T argument, this overload is chosen
		/// over the inherited ICommBase one.
		/// </summary>
		void AddPropertyTest(T comm, string property);
	}
}
