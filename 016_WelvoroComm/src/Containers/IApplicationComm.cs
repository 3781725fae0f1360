/*
 * Declares the contract for the application-level object, which combines the spec, command,
 * message, recorder and document roles. Its members cover startup, plugins, resource lookup, mode
 * flags, logging, temp areas, expression evaluation and queued action items. Most operations take
 * an ICommContext that callers pass along from call to call. Startup is split into separate calls:
 * InitializeApplication, the library initializers, PrepareToBuildSystems, BuildSystems,
 * InitializeSystems, StartupSystems and PlayApplication. The interface itself cannot enforce an
 * order among these calls.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Specs;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Welvoro.Comm.Containers
{
	public interface IApplicationComm : ISpecBase, ICommandBase, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect, ICommandHandler, IBasicCommandHandler, IMessageHandler, IRecorderComm, IDocumentComm
	{
		/// <summary>
		/// Settable as a whole list, so callers can replace the collection instead of adding one
		/// item at a time through AddPlugin.
		/// </summary>
		List<IPluginableSystem> UndefinedPlugins { get; set; }

		IThreadHandlerComm ThreadHandler { get; set; }

		ISessionComm Session { get; set; }

		/// <summary>
		/// LastApplicationState and ApplicationState are independent setters, so keeping the
		/// previous state in step is left to whoever sets them.
		/// </summary>
		ApplicationStateType LastApplicationState { get; set; }

		ApplicationStateType ApplicationState { get; set; }

		IApplicationSpec AppSpec { get; }

		string ThreadId { get; }

		bool SuppressGui { get; set; }

		List<IMessageComm> StartupMessages { get; set; }

		string GetLibraryPath(ICommContext context);

		string GetUserLibraryPath(ICommContext context);

		void AddPackage(IPackageComm package);

		/// <summary>
		/// Unlike the overload above, this one receives no package and returns an IPackageComm, so
		/// the implementation supplies the package.
		/// </summary>
		IPackageComm AddPackage(ICommContext context);

		void AddSystem(ISpecSystem system);

		void AddApplicationLibrary(IApplicationLibraryComm library);

		void InitializeApplication(ICommContext context);

		void InitializeMessageLibrary(ICommContext context);

		/// <summary>
		/// Each Get*Library accessor takes no context and pairs with an Initialize*Library call
		/// that does.
		/// </summary>
		MessageLibrary GetMessageLibrary();

		void InitializeRecycleLibrary(ICommContext context);

		RecycleLibrary GetRecycleLibrary();

		void InitializeActionLogLibrary(ICommContext context);

		ActionLogLibrary GetActionLogLibrary();

		void PrepareToBuildSystems(ICommContext context);

		void BuildSystems(ICommContext context);

		void InitializeSystems(ICommContext context);

		void InitializeResourceMap(ICommContext context);

		void InitializeDirectories(ICommContext context);

		void RemoveTempDirectories(ICommContext context);

		bool HasRunningThreads();

		/// <summary>
		/// HasResourceAsStream and HasResourceAsObject let callers test a name before calling
		/// GetResource or GetResourceAsObject.
		/// </summary>
		bool HasResourceAsStream(string name);

		Stream GetResource(string name);

		byte[] GetResourceAsBytes(string name);

		object GetResourceAsObject(string name);

		string GetResourceAsString(string name);

		bool HasResourceAsObject(string name);

		Image GetResourceAsImage(string name);

		/// <summary>
		/// Only types implementing IExecutionContainerSystem can be requested.
		/// </summary>
		List<T> GetExecutionContainerSystems<T>() where T : IExecutionContainerSystem;

		string GetWorkingDirectory(ICommContext context);

		string GetCompanyName();

		string GetProductName();

		string GetProductVersion();

		void AddPlugin(IPluginableSystem plugin);

		void EngagePlugins();

		int GetProductDebugMode();

		bool IsRunningInBetaMode(ICommContext context);

		bool IsRunningInAlphaMode(ICommContext context);

		bool IsRunningInDebugMode(ICommContext context);

		bool IsRunningDebugGUILayoutMode(ICommContext context);

		bool IsRunningDebugGUIMode(ICommContext context);

		bool IsRunningDebugGraphicsMode(ICommContext context);

		bool IsRunningInAdminMode(ICommContext context);

		/// <summary>
		/// In each of these setters the bool, named admin throughout, is the new value for the mode
		/// named by the method.
		/// </summary>
		void SetIsRunningInAdminMode(bool admin, ICommContext context);

		void SetIsRunningInBetaMode(bool admin, ICommContext context);

		void SetIsRunningInAlphaMode(bool admin, ICommContext context);

		void SetIsRunningInDebugMode(bool admin, ICommContext context);

		bool IsTurningOnCVF(ICommContext context);

		void FlushStreams(ICommContext context);

		void CloseStreams(ICommContext context);

		void RecordDebug(ICommBase sender, string message, int msgLevel, ICommContext context);

		string GetEventOutput(ICommContext context);

		string GetDebugOutput(ICommContext context);

		string GetEventLogPath(ICommContext context);

		string GetDebugLogPath(ICommContext context);

		/// <summary>
		/// Unlike most members here, this takes no ICommContext, and it names the target parent
		/// container directly.
		/// </summary>
		void ImportFile(string filePath, IContainerComm parent, string importType, string namingConvention);

		IDataSystem GetDataSystem(ICommContext context);

		string GetTemporaryDirectory(ICommContext context);

		string GetSessionDirectory(ICommContext context);

		string GetApplicationDirectory(ICommContext context);

		string CreateNewTempArea(ICommContext context);

		/// <summary>
		/// The overloads differ only in whether the caller names the area; GetCurrentTempAreaPaths
		/// and GetCurrentTempAreaNames list the areas.
		/// </summary>
		string CreateNewTempArea(string areaName, ICommContext context);

		List<string> GetCurrentTempAreaPaths(ICommContext context);

		List<string> GetCurrentTempAreaNames(ICommContext context);

		IScriptEngineGroup GetScriptEngine(string name, ICommContext context);

		object RunExpression(string exp, Dictionary<string, object> variables, ICommContext context);

		/// <summary>
		/// The variableName overloads add one more string beside the variables dictionary; the
		/// generic forms return T instead of object.
		/// </summary>
		object RunExpression(string exp, Dictionary<string, object> variables, string variableName, ICommContext context);

		T RunGenericExpression<T>(string exp, Dictionary<string, object> variables, ICommContext context);

		T RunGenericExpression<T>(string exp, Dictionary<string, object> variables, string variableName, ICommContext context);

		IPackageComm GetActivePackage(ICommContext context);

		void SetActivePackage(IPackageComm pak, ICommContext context);

		void StartupSystems(ICommContext context);

		void PlayApplication(ICommContext context);

		void NotifyApplicationStatus(string status, ICommContext context);

		/// <summary>
		/// The start and end events each carry a fromGuid, which identifies the sender of the
		/// event.
		/// </summary>
		void FireStartLongOperationEvent(string fromGuid, ICommContext context);

		void FireEndLongOperationEvent(string fromGuid, ICommContext context);

		/// <summary>
		/// Action items are queued per group string; HasActionItems lets callers test a group
		/// before asking GetNextActionItem for its next command.
		/// </summary>
		void AddActionItem(ICommandBase cmd, string group, ICommContext context);

		ICommandBase GetNextActionItem(string group, ICommContext context);

		bool HasActionItems(string group, ICommContext context);

		void AddActionGroup(string group, ICommContext context);

		string MakeGuidsReadable(List<string> guids, ICommContext context);

		string GetReportDirectory(ICommContext context);
	}
}
