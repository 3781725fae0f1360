/*
 * Builds the "Library" editor tab, which lets a user link the edited object to a library
 * reference, choose synchronization flags and pick a target library and catalog. The constructor
 * creates a child "Data" container of string and bool values. buildSpec then lays out controls
 * bound to those values through paths of the form GUID + "/Data/" + name. When the buddy is an
 * IGuiSetupAid, InitializeSpec registers a temporary "ReferenceIdCopy" value with it, and Reset
 * copies filter settings from the aid's cached "ReferenceId" spec. RefreshValues copies the aid's
 * "ReferenceId" string into that temporary value. RegisterWithGuiAid and Reset both use m_refId,
 * which only buildSpec creates.
 */
using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;


namespace Welvoro.Comm.Gui.ViewSpecs {
	/// <summary>
	/// Inherits the editor-group type and icon, then replaces the name and label with "Library".
	/// </summary>
	public class EditorLibraryViewSpec : EditorGroupViewSpec {

		#region Constructors
		public EditorLibraryViewSpec() {
			this.PipeVisible = true;
			Name = "Library";
			Label = "Library";

			//Data values here
			m_localData = new SimpleContainerComm();
			m_localData.Name = "Data";
			this.Add(m_localData);

			m_referenceIdData = new StringComm();
			m_referenceIdData.Name = "ReferenceIdCopy";
			m_localData.Add(m_referenceIdData);

			m_selectedLibrary = new StringComm();
			m_selectedLibrary.Name = "SelectedLibrary";
			m_localData.Add(m_selectedLibrary);

			m_selectedColumn = new StringComm();
			m_selectedColumn.Name = "SelectedCatalog";
			m_localData.Add(m_selectedColumn);

			m_referenceDescriptionData = new StringComm();
			m_referenceDescriptionData.Name = "ReferenceDescription";
			m_localData.Add(m_referenceDescriptionData);

			m_updateRefBtn = new BoolComm();
			m_updateRefBtn.Name = "UpdateReference";
			m_updateRefBtn.Value = false;
			m_localData.Add(m_updateRefBtn);

			m_insertNewBtn = new BoolComm();
			m_insertNewBtn.Name = "InsertNew";
			m_insertNewBtn.Value = false;
			m_localData.Add(m_insertNewBtn);

			m_insertNewNoInheritBtn = new BoolComm();
			m_insertNewNoInheritBtn.Name = "InsertNewNoInherit";
			m_insertNewNoInheritBtn.Value = false;
			m_localData.Add(m_insertNewNoInheritBtn);

			m_isRefSyncBtn = new BoolComm();
			m_isRefSyncBtn.Name = "IsRefSync";
			m_isRefSyncBtn.Value = false;
			m_localData.Add(m_isRefSyncBtn);

			m_isInheritSyncBtn = new BoolComm();
			m_isInheritSyncBtn.Name = "IsInheritSync";
			m_isInheritSyncBtn.Value = false;
			m_localData.Add(m_isInheritSyncBtn);

			// IsAutomaticSync is the only flag here that starts as true, so the "Automatically
			// synchronize" checkbox shows as checked until changed.
			m_isAutomaticallySyncBtn = new BoolComm();
			m_isAutomaticallySyncBtn.Name = "IsAutomaticSync";
			m_isAutomaticallySyncBtn.Value = true;
			m_localData.Add(m_isAutomaticallySyncBtn);

			m_doRefUpdateBtn = new BoolComm();
			m_doRefUpdateBtn.Name = "DoRefUpdate";
			m_doRefUpdateBtn.Value = false;
			m_localData.Add(m_doRefUpdateBtn);

			m_noChanges = new BoolComm();
			m_noChanges.Name = "NoChanges";
			m_noChanges.Value = false;
			m_localData.Add(m_noChanges);

			// Matches the name of the temporary StringComm that RegisterWithGuiAid adds to the
			// aid. RefreshValues looks this path up through the aid, not in the local "Data"
			// container.
			DataPath = "ReferenceIdCopy";
		}


		#endregion

		/// <summary>
		/// Reports visible only when the base is visible and the application runs in beta or admin
		/// mode. For example, a spec set visible in debug mode alone still reads false. The setter
		/// writes only to the base, so a read can differ from the value just set.
		/// </summary>
		public override bool Visible {
			get {
				return base.Visible && (CurrentContext.CurrentApplication.IsRunningInBetaMode(CurrentContext) ||
					                   CurrentContext.CurrentApplication.IsRunningInAdminMode(CurrentContext));
			}
			set {
				base.Visible = value;
			}
		}

		/// <summary>
		/// Registers when it has never done so, or when "ReferenceIdCopy" is missing from the aid's
		/// comma-separated temp paths, so a lost temp value is added again. Labels, the temp
		/// StringComm and the view-spec mapping to m_refId are added together, and only then is the
		/// flag set.
		/// </summary>
		public virtual void RegisterWithGuiAid(IGuiSetupAid aid, ICommContext context) {
			if ((!m_hasInitializedWithAid) || (StringUtilities.SplitByComma(aid.GetAllTempDataPaths(context)).IndexOf("ReferenceIdCopy") < 0))  {
				aid.AddLabel("ReferenceIdCopy", "Library Reference");
				aid.AddLabel("Library", "Library");
				StringComm tempIdObject = new StringComm();
				tempIdObject.Name = "ReferenceIdCopy";
				aid.AddToTemp(tempIdObject, context);

				aid.UpdateViewSpecForPath("ReferenceIdCopy", m_refId, context);
				m_hasInitializedWithAid = true;
			}
		}

		/// <summary>
		/// Registration with the aid runs before base initialization. Afterward the stored
		/// visibility is set from beta mode alone, while the getter still also accepts admin mode.
		/// </summary>
		public override void InitializeSpec(ICommContext context, bool recurse) {
			if (GetBuddy(context) is IGuiSetupAid) {
				RegisterWithGuiAid(GetBuddy(context) as IGuiSetupAid, context);
			}
			base.InitializeSpec(context, recurse);
			Visible = context.CurrentApplication.IsRunningInBetaMode(context);
		}

		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args) {
			base.HandleCommandEvent(sender, args);
		}


		/// <summary>
		/// Visibility is stored from admin or debug mode here, unlike the beta-mode rule used in
		/// InitializeSpec. The reference picker is then set up before base.Reset runs.
		/// </summary>
		public override void Reset(ICommContext context, bool recurse) {
			Visible = (context.CurrentApplication.IsRunningInAdminMode(context) || context.CurrentApplication.IsRunningInDebugMode(context));
			if (GetBuddy(context) is IGuiSetupAid) {
				IGuiSetupAid aid = GetBuddy(context) as IGuiSetupAid;
				IViewSpec refSpec = aid.GetCachedViewSpec("ReferenceId",context);
				if (refSpec is LibraryReferenceViewSpec) {
					LibraryReferenceViewSpec referenceSpec = refSpec as LibraryReferenceViewSpec;
					// Replaces the BuddyId that buildSpec set to this spec's GUID with the aid's
					// GUID. The where-field settings copied below make the picker filter the same
					// way as the cached "ReferenceId" spec.
					m_refId.BuddyId = aid.GUID;
					m_refId.WhereFields = referenceSpec.WhereFields;
					m_refId.WhereColumnFields = referenceSpec.WhereColumnFields;
					m_refId.WhereValueFields = referenceSpec.WhereValueFields;
				}
			}
			base.Reset(context, recurse);
		}

		/// <summary>
		/// Copies only when both the aid's value at DataPath and its "ReferenceId" value are
		/// StringComm. Otherwise the copy is left unchanged, and base.RefreshValues still runs.
		/// </summary>
		public override void RefreshValues(ICommContext context, bool recurse) {
			if (GetBuddy(context) is IGuiSetupAid) {
				IGuiSetupAid aid = GetBuddy(context) as IGuiSetupAid;

				IAtomComm refCopy = null;

				if (aid.GetData(DataPath, context) is StringComm) {
					refCopy = (IAtomComm)aid.GetData(DataPath, context);
				}
				if ((refCopy != null) && (aid.GetData("ReferenceId", context) is StringComm)) {
					string id = (aid.GetData("ReferenceId", context) as StringComm).Value;
					refCopy.ValueFromString(id);
				}
			}

			base.RefreshValues(context, recurse);
		}


		/// <summary>
		/// Builds three bordered groups in a vertical layout: reference information, sync options
		/// and library extension. It then calls base.buildSpec.
		/// </summary>
		protected override void buildSpec(ICommContext context) {
			bool isAdmin = context.CurrentApplication.IsRunningInAdminMode(context);
			bool isDebug = context.CurrentApplication.IsRunningInDebugMode(context);

			ScrollType = ScrollTypes.Vertical;
			VerticalLayoutViewSpec vert = new VerticalLayoutViewSpec();
			vert.Name = "EditorLibraryVert";
			this.Add(vert);

			LineGroupViewSpec group = new LineGroupViewSpec();
			group.Name = "Reference Information";
			group.Label = "Reference Information";
			group.ShowBorder = true;
			vert.Add(group);
			{
				LabelViewSpec label = new LabelViewSpec();
				label.Name = "Reference Description";
				label.Label = "Set or remove the object for which this item is based upon.";
				group.Add(label);

				m_refId = new LibraryReferenceViewSpec();
				m_refId.Name = "ReferenceCopy";
				m_refId.Label = "Reference";
				// Points at the ReferenceIdCopy StringComm that the constructor put in the local
				// "Data" container. The BuddyId on the next line is later overwritten in Reset.
				m_refId.DataPath = GUID + "/Data/ReferenceIdCopy";
				m_refId.BuddyId = GUID;
				group.Add(m_refId);

				label = new LabelViewSpec();
				label.Name = "Reference Description";
				label.Label = "";
				label.DataPath = GUID + "/Data/ReferenceDescription";
				group.Add(label);
			}

			LineGroupViewSpec lgroup = new LineGroupViewSpec();
			lgroup.Name = "SyncOptions";
			lgroup.Label = "Synchronization Options";
			lgroup.ShowBorder = true;
			lgroup.Height = 120;
			// Admin mode is read once at build time, so this group and its three checkboxes keep
			// that visibility until the spec is built again.
			lgroup.Visible = isAdmin;
			vert.Add(lgroup);
			{
				m_isInheritBtn = new BooleanViewSpec();
				m_isInheritBtn.Name = "IsInheriting";
				m_isInheritBtn.Label = "This object is inheriting from library object.";
				m_isInheritBtn.BuddyId = GUID;
				m_isInheritBtn.DataPath = GUID + "/Data/IsInheritSync";
				m_isInheritBtn.Height = 25;
				m_isInheritBtn.HideLabel = false;
				m_isInheritBtn.Visible = isAdmin;
				lgroup.Add(m_isInheritBtn);

				m_isRefBtn = new BooleanViewSpec();
				m_isRefBtn.Name = "IsReference";
				m_isRefBtn.Label = "This object may be referenced from other objects.";
				m_isRefBtn.BuddyId = GUID;
				m_isRefBtn.DataPath = GUID + "/Data/IsRefSync";
				m_isRefBtn.Height = 25;
				m_isRefBtn.HideLabel = false;
				m_isRefBtn.Visible = isAdmin;
				lgroup.Add(m_isRefBtn);

				m_autoBtn = new BooleanViewSpec();
				m_autoBtn.Name = "AutomaticSync";
				m_autoBtn.Label = "Automatically synchronize this object.";
				m_autoBtn.BuddyId = GUID;
				m_autoBtn.DataPath = GUID + "/Data/IsAutomaticSync";
				m_autoBtn.Height = 25;
				m_autoBtn.HideLabel = false;
				m_autoBtn.Visible = isAdmin;
				lgroup.Add(m_autoBtn);
			}

			LineGroupViewSpec groupLib = new LineGroupViewSpec();
			groupLib.Name = "AddToLibrary";
			groupLib.Label = "Library Extension";
			groupLib.ShowBorder = true;
			groupLib.Dock = AlignmentTypes.DockTop;
			vert.Add(groupLib);
			{
				// All four radio buttons are created disabled, and none is enabled anywhere in
				// this class.
				RadioButtonViewSpec button = new RadioButtonViewSpec();
				button.Name = "NoChangetn";
				button.Label = "Do not make changes to library.";
				button.DataPath = GUID + "/Data/NoChange";
				button.BuddyId = GUID;
				button.Enabled = false;
				groupLib.Add(button);

				button = new RadioButtonViewSpec();
				button.Name = "UpdateReferenceBtn";
				button.Label = "Update the associated reference in library with current editor values.";
				button.DataPath = GUID + "/Data/UpdateReference";
				button.BuddyId = GUID;
				button.Enabled = false;
				groupLib.Add(button);

				button = new RadioButtonViewSpec();
				button.Name = "InsertNewReferenceBtn";
				button.Label = "Insert as a new reference in library and inherit.";
				button.DataPath = GUID + "/Data/InsertNew";
				button.BuddyId = GUID;
				button.Enabled = false;
				groupLib.Add(button);

				button = new RadioButtonViewSpec();
				button.Name = "InsertNewReferenceNoInheritBtn";
				button.Label = "Insert as a new reference in library and do not inherit.";
				button.DataPath = GUID + "/Data/InsertNewNoInherit";
				button.BuddyId = GUID;
				button.Enabled = false;
				groupLib.Add(button);

				LineGroupViewSpec groupLibrary = new LineGroupViewSpec();
				groupLibrary.Name = "LibraryGroup";
				groupLibrary.Label = "Targeted Library";
				groupLibrary.MaximumLabelWidth = 75;
				groupLib.Add(groupLibrary);
				{
					m_library = new ComboAndButtonViewSpec();
					m_library.Name = "Library";
					m_library.Label = "Library:";
					m_library.BuddyId = GUID;
					m_library.MaximumWidth = 250;
					m_library.Height = 30;
					// Binds the library combo to the picker's GUID only when exactly one object is
					// found and it is a view spec. With zero, several or a non-view-spec match,
					// DataPath stays unset.
					var libraries = PathComm.FindObjects("$(CurrentApplication)/Dialogs/[0]/CommonDialogs/LibraryPicker",context);
					if ((libraries.Count == 1) && ((libraries[0] as IViewSpec) != null)) {
						m_library.DataPath = (libraries[0] as IViewSpec).GUID;
					}
					groupLibrary.Add(m_library);

					m_table = new ComboAndButtonViewSpec();
					m_table.Name = "Catalog";
					m_table.Label = "Catalog:";
					m_table.BuddyId = GUID;
					m_table.Height = 30;
					m_table.MaximumWidth = 250;
					// Reuses the same variable and the same single-match rule for the catalog
					// picker.
					libraries = PathComm.FindObjects("$(CurrentApplication)/Dialogs/[0]/CommonDialogs/CatalogPicker", context);
					if ((libraries.Count == 1) && ((libraries[0] as IViewSpec) != null)) {
						m_table.DataPath = (libraries[0] as IViewSpec).GUID;
					}
					groupLibrary.Add(m_table);

					BooleanViewSpec boolSpec = new BooleanViewSpec();
					boolSpec.Name = "DoRefUpdate";
					boolSpec.Label = "Perform the above during Apply";
					boolSpec.BuddyId = GUID;
					boolSpec.DataPath = GUID + "/Data/DoRefUpdate";
					boolSpec.HideLabel = false;
					// Added to groupLib, not to the inner picker group, so this checkbox sits
					// after the library and catalog pickers in the extension group.
					groupLib.Add(boolSpec);
				}
			}

			base.buildSpec(context);
		}

		#region Data members

		/// <summary>
		/// Values created in the constructor and owned by m_localData. The controls from buildSpec
		/// read and write them through paths.
		/// </summary>
		private SimpleContainerComm m_localData;
		private StringComm m_referenceIdData;
		private BoolComm m_noChanges;
		private StringComm m_referenceDescriptionData;
		private StringComm m_selectedLibrary;
		private StringComm m_selectedColumn;
		private BoolComm m_updateRefBtn;
		private BoolComm m_insertNewBtn;
		private BoolComm m_isRefSyncBtn;
		private BoolComm m_isInheritSyncBtn;
		private BoolComm m_isAutomaticallySyncBtn;
		private BoolComm m_insertNewNoInheritBtn;
		private BoolComm m_doRefUpdateBtn;

		/// <summary>
		/// Controls created in buildSpec and kept as fields.
		/// </summary>
		private ComboAndButtonViewSpec m_library;
		private ComboAndButtonViewSpec m_table;
		private BooleanViewSpec m_isInheritBtn;
		private BooleanViewSpec m_isRefBtn;
		private BooleanViewSpec m_autoBtn;

		/// <summary>
		/// Created in buildSpec and reconfigured by RegisterWithGuiAid and Reset.
		/// </summary>
		private LibraryReferenceViewSpec m_refId;

		/// <summary>
		/// Set once registration with the aid succeeds. It is checked together with the aid's temp
		/// paths in RegisterWithGuiAid.
		/// </summary>
		private bool m_hasInitializedWithAid;

		#endregion



	}




}
