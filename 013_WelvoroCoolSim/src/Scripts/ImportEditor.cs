/*
 * Builds the import settings editor for a target view spec when a build-spec rule runs. CanRun
 * lets the script run only for the "BuildSpec" rule action on an EditorViewSpec target. DoWork
 * gets a front copy through the target's GUI aid and stops unless that copy is an ImportComm. It
 * then registers labels, adds temporary Comm fields, and builds an "Import" group and an
 * "Advanced" group whose widgets bind to those fields by matching names. The path-browser helpers
 * fill placement pickers with node trees of libraries and their tables, or of packages and their
 * nested documents.
 */
namespace Welvoro.CoolSim.Scripts
{
	using Welvoro.Comm.Atoms;
	using Welvoro.Comm.Base;
	using Welvoro.Comm.Containers;
	using Welvoro.Comm.Context;
	using Welvoro.Comm.Graphics;
	using Welvoro.Comm.Gui;
	using Welvoro.Comm.Gui.Interfaces;
	using Welvoro.Comm.Gui.ViewSpecs;
	using Welvoro.Comm.Specs;
	using Welvoro.Comm.Utils;
	using System.Collections;
	using System.Collections.Generic;

	[CompiledScript("ImportEditor")]
	public class ImportEditor : CompiledScriptEntry
	{
		public override bool CanRun(ICommContext context)
		{
			// The flag means "do not run", so the method returns its negation at the end.
			bool result = false;
			// Equals is the static object.Equals, so a null rule action compares unequal and
			// blocks the script.
			dynamic ruleAction = context.GetDataItem("RuleAction");
			// check rule action
			if (!Equals(ruleAction, "BuildSpec"))
			{
				result = true;
			}

			// check target
			dynamic target = context.GetObject("Target");

			// target must be an editor view spec
			if (!result && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
			{
				// Because !result is tested first, target.GetType() is only called when the action
				// is "BuildSpec".
				result = true;
			}

			// Example: action "BuildSpec" with an EditorViewSpec target leaves result false, so
			// this returns true; any other action sets result true, so this returns false.
			return !result;

		}


		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");

			dynamic app = context.CurrentApplication;
			dynamic currentRootDocument = app.Session.CurrentContext.CurrentRootDocument;

			IGuiSetupAid guiLibrarySetupAid = target.GetGuiAid();
			// Every later step works against this front copy's temporary container, so the type
			// check below gates the whole editor build.
			dynamic targetCopy = guiLibrarySetupAid.GetFrontCopy(context);
			if (!CommFactory.IsOfType(targetCopy.GetType(), "ImportComm")) {
				// For a non-import copy nothing is added to the target: no labels, fields or
				// groups.
				return;
			}
			//
			//    In fields we use Uppercase for first character
			//
			guiLibrarySetupAid.AddLabel("CSV", "CSV File");
			// Label keys are the same strings used below as field names and view spec paths, so
			// each widget picks up its display text through the shared name.
			guiLibrarySetupAid.AddLabel("XML", "Native XML Input");
			guiLibrarySetupAid.AddLabel("Direct", "Direct Import");
			guiLibrarySetupAid.AddLabel("XSL", "XSL Transformation");
			guiLibrarySetupAid.AddLabel("Placement", "Placement");
			guiLibrarySetupAid.AddLabel("Transform File", "Transform File");
			guiLibrarySetupAid.AddLabel("Input File", "Input File");
			guiLibrarySetupAid.AddLabel("XMLPlacement", "XML Placement");
			guiLibrarySetupAid.AddLabel("Overwrite", "Overwrite");
			guiLibrarySetupAid.AddLabel("IgnoreRootInXML", "Ignore Root");

			//
			//    Whenever you build copy comm you must add it to temporary container.
			//
			foreach (string tempName in new string[] { "CSV", "XSL", "Direct", "XML", "IgnoreRootInXML" })
			{
				// All five flags start false: the two input-type radios, the two transformation
				// radios and the ignore-root option. Their names must match the paths passed to
				// UpdateViewSpecForPath and GetViewSpecForPath later.
				BoolComm option = new BoolComm(false);
				option.Name = tempName;
				guiLibrarySetupAid.AddToTemp(option, context);
			}
			// The file and string fields follow the same pattern: create the field, name it, then
			// register it in the temporary container before any view spec refers to it by that
			// name.
			FileComm inputFile = new FileComm();
			inputFile.Name = "Input File";
			guiLibrarySetupAid.AddToTemp(inputFile, context);
			FileComm transformFile = new FileComm();
			transformFile.Name = "Transform File";
			guiLibrarySetupAid.AddToTemp(transformFile, context);
			StringComm placement = new StringComm();
			placement.Name = "Placement";
			guiLibrarySetupAid.AddToTemp(placement, context);
			StringComm xmlPlacement = new StringComm();
			xmlPlacement.Name = "XMLPlacement";
			guiLibrarySetupAid.AddToTemp(xmlPlacement, context);
			StringComm lastInputType = new StringComm (); 
			lastInputType.Name = "LastInputType"; 
			guiLibrarySetupAid.AddToTemp(lastInputType, context); 

			//
			//    Create your top level ViewSpec which drives editor group
			//
			EditorGroupViewSpec importGroup = new EditorGroupViewSpec();
			// The group is added to the target first and only then passed to
			// UpdateContainerViewSpec.
			importGroup.Name = "Import";
			importGroup.Label = "Import Objects";
			importGroup.ScrollType = ScrollTypes.Both;
			target.Add(importGroup);
			guiLibrarySetupAid.UpdateContainerViewSpec(importGroup, context);
			//
			//    Description of CSV type of inputs
			//
			VerticalLayoutViewSpec completeLayout = new VerticalLayoutViewSpec();
			completeLayout.Name = "ImportLayout";
			importGroup.Add(completeLayout);
			LineGroupViewSpec inputGroup = new LineGroupViewSpec();
			inputGroup.Name = "Input Group";
			inputGroup.Label = "Input";
			inputGroup.ShowBorder = true;
			completeLayout.Add(inputGroup);
			GridLayoutViewSpec inputTypeGrid = new GridLayoutViewSpec();
			inputTypeGrid.Name = "InputFileTypeChoiceLayout";
			inputTypeGrid.Height = -1;
			// One row and two columns give each input-type radio button its own cell.
			inputTypeGrid.NumRows = 1;
			inputTypeGrid.NumCols = 2;
			inputGroup.Add(inputTypeGrid);
			// make columns
			inputTypeGrid.Add(new ColumnViewSpec { Name = "CSVColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
			// The two columns are 50 percent each, so together they fill the grid's width.
			inputTypeGrid.Add(new ColumnViewSpec { Name = "XMLColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
		
			//
			//    Setting up input type radio group with 2 radio buttons.
			//
			RadioButtonViewSpec csvButton = new RadioButtonViewSpec();
			csvButton.Name = "CSV";
			csvButton.TopPadding = 0;
			inputTypeGrid.Add(csvButton);
			// Binds this radio button to the temporary "CSV" bool by path name, so the button's
			// state reads and writes that field.
			guiLibrarySetupAid.UpdateViewSpecForPath("CSV", csvButton, context);
			csvButton.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 0 });
			RadioButtonViewSpec xmlButton = new RadioButtonViewSpec();
			xmlButton.Name = "XML";
            xmlButton.TopPadding = 0;
			inputTypeGrid.Add(xmlButton);
			guiLibrarySetupAid.UpdateViewSpecForPath("XML", xmlButton, context);
			// Row 0, column 1 puts the XML button next to the CSV button, which sits in row 0,
			// column 0.
			xmlButton.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 1 });
			// The input file picker sits in the input group below the radio grid, not inside a
			// grid cell, so it spans the group's width.
			FileViewSpec inputFileSpec = new FileViewSpec();
			inputFileSpec.Name = "Input File";
			inputFileSpec.Label = "...";
			inputFileSpec.FileViewType = FileViewSpecType.OpenFile;
			inputGroup.Add(inputFileSpec);

			// Input file settings
			guiLibrarySetupAid.UpdateViewSpecForPath("Input File", inputFileSpec, context);

			// CSV
			LineGroupViewSpec csvFileGroup = new LineGroupViewSpec();
			csvFileGroup.Name = "CSV Group";
			csvFileGroup.Label = "CSV File";
			csvFileGroup.ShowBorder = true;
			completeLayout.Add(csvFileGroup);
			//
			//    Setting up placement path
			//
			PathViewSpec placementPath = new PathViewSpec();
			placementPath.Name = "Placement";
			placementPath.Label = "...";
			csvFileGroup.Add(placementPath);
			// The binding to the "Placement" string field is set up before InitializePathBrowser
			// adds the browse tree to the same spec.
			guiLibrarySetupAid.UpdateViewSpecForPath("Placement", placementPath, context);
			// The CSV placement browser lists libraries and their tables but not packages.
			InitializePathBrowser(context, placementPath, true, false);

			// XML
			LineGroupViewSpec xmlFileGroup = new LineGroupViewSpec();
			xmlFileGroup.Name = "XML Group";
			xmlFileGroup.Label = "Native XML Input";
			xmlFileGroup.ShowBorder = true;
			completeLayout.Add(xmlFileGroup);
			PathViewSpec xmlPlacementPath = new PathViewSpec();
			xmlPlacementPath.Name = "XMLPlacement";
			xmlPlacementPath.Label = "...";
			xmlFileGroup.Add(xmlPlacementPath);
			guiLibrarySetupAid.UpdateViewSpecForPath("XMLPlacement", xmlPlacementPath, context);
			// The XML placement browser is the reverse: packages and nested documents, with no
			// libraries. The next call builds the ignore-root view spec for the "IgnoreRootInXML"
			// field inside this XML group.
			InitializePathBrowser(context, xmlPlacementPath, false, true);
			// Ignore root option
			guiLibrarySetupAid.GetViewSpecForPath("IgnoreRootInXML", xmlFileGroup, true, context);

			//
			//    Description of Advanced features
			//
			EditorGroupViewSpec advancedGroup = new EditorGroupViewSpec();
			// The second top-level group on the target, built the same way as "Import": group,
			// container update, vertical layout, bordered line group, then a two-column radio
			// grid.
			advancedGroup.Name = "Advanced";
			advancedGroup.Label = "Advanced";
			advancedGroup.ScrollType = ScrollTypes.Both;
			target.Add(advancedGroup);
			guiLibrarySetupAid.UpdateContainerViewSpec(advancedGroup, context);
			VerticalLayoutViewSpec completeAdvance = new VerticalLayoutViewSpec();
			completeAdvance.Name = "AdvancedLayout";
			advancedGroup.Add(completeAdvance);
			LineGroupViewSpec transformationGroup = new LineGroupViewSpec();
			transformationGroup.Name = "Transformation Group";
			transformationGroup.Label = "Transformation";
			transformationGroup.ShowBorder = true;
			completeAdvance.Add(transformationGroup);
			GridLayoutViewSpec transformationGrid = new GridLayoutViewSpec();
			transformationGrid.Name = "TransformationChoiceLayout";
			transformationGrid.Height = -1;
			transformationGrid.NumRows = 1;
			transformationGrid.NumCols = 2;
			transformationGroup.Add(transformationGrid);
			// COLUMNS
			transformationGrid.Add(new ColumnViewSpec { Name = "DirectColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
			transformationGrid.Add(new ColumnViewSpec { Name = "XSLColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
			//
			//    Setting up transformation radio group with 2 radio buttons.
			//
			RadioButtonViewSpec directButton = new RadioButtonViewSpec();
			directButton.Name = "Direct";
            directButton.TopPadding = 0;
			transformationGrid.Add(directButton);
			guiLibrarySetupAid.UpdateViewSpecForPath("Direct", directButton, context);
			// Direct goes in column 0 and XSL in column 1, mirroring the CSV/XML layout above.
			directButton.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 0 });
			RadioButtonViewSpec xslButton = new RadioButtonViewSpec();
			xslButton.Name = "XSL";
            xslButton.TopPadding = 0;
			transformationGrid.Add(xslButton);
			guiLibrarySetupAid.UpdateViewSpecForPath("XSL", xslButton, context);
			xslButton.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 1 });
			// The transform file picker binds to the "Transform File" field registered earlier.
			FileViewSpec transformFileSpec = new FileViewSpec();
			transformFileSpec.Name = "Transform File";
			transformFileSpec.Label = "...";
			transformFileSpec.FileViewType = FileViewSpecType.OpenFile;
			transformationGroup.Add(transformFileSpec);

			// Transform file settings
			guiLibrarySetupAid.UpdateViewSpecForPath("Transform File", transformFileSpec, context);

			// Analyzer
			EditorAnalyzerViewSpec analyzer = new EditorAnalyzerViewSpec();
			// The analyzer is initialized against the whole target after both groups have been
			// added to it.
			guiLibrarySetupAid.InitializeAnalyzer(analyzer, target, context);
		}

		void InitializePathBrowser(ICommContext context, dynamic parent, bool includeLibs, bool showPackages)
		{
			// Sets three comma-separated image names on the path spec; the tree nodes added below
			// set SelectedIndex to 0, 1 or 2.
			parent.ImageResources = "debug_libraries.png,debug_package.png,debug_container.png";
			// The two flags are independent, so one call can add a Libraries root, a Packages
			// root, both, or neither.
			if (includeLibs)
			{
				NullProxyViewSpec browseLibs = new NullProxyViewSpec();
				browseLibs.Label = "Libraries";
				browseLibs.Name = "Libraries";
				browseLibs.Selected = false;
				browseLibs.SelectedIndex = 2;
				// The library nodes are filled in before this root is attached to the parent; the
				// Packages branch below attaches its root first and fills it afterwards.
				AddLibrariesToPath(context, browseLibs);
				parent.Add(browseLibs);
			}
			if (showPackages)
			{
				NullProxyViewSpec browsePackages = new NullProxyViewSpec();
				browsePackages.Label = "Packages";
				browsePackages.Name = "Packages";
				browsePackages.Selected = false;
				browsePackages.SelectedIndex = 2;
				parent.Add(browsePackages);
				AddDocumentsToPath(context, browsePackages);
			}
		}

		void AddLibrariesToPath(ICommContext context, dynamic parent)
		{
			// The libraries are copied into a new list before the loop. Each library becomes one
			// node whose DataPath is its GUID.
			IList<ILibraryComm> libs = new List<ILibraryComm>(context.CurrentMainApplication.GetLibraries());
			foreach (ILibraryComm lib in libs)
			{
				NullProxyViewSpec library = new NullProxyViewSpec();
				library.Name = lib.Name;
				library.Description = lib.Description;
				library.Label = lib.Name;
				library.SelectedIndex = 2;
				library.Selected = false;
				library.DataPath = lib.GUID;
				parent.Add(library);
				List<ILibraryTableComm> tables = new List<ILibraryTableComm>();
				// Only the library's direct tables are gathered, and each becomes a leaf node, so
				// this tree is two levels deep under the Libraries root.
				lib.GetChildDocuments(ref tables, false);
				foreach (ILibraryTableComm table in tables) {
					NullProxyViewSpec tableView = new NullProxyViewSpec();
					tableView.Name = table.Name;
					tableView.Description = table.Description;
					tableView.Label = table.Name;
					tableView.SelectedIndex = 0;
					// Table nodes are marked selected and library nodes are not. An empty table
					// list leaves the library node with no children.
					tableView.Selected = true;
					tableView.DataPath = table.GUID;
					library.Add(tableView);
				}
			}
		}

		void AddDocumentsToPath(ICommContext context, dynamic parent)
		{
			List<IPackageComm> packages = new List<IPackageComm>();
			// Packages come from the main application's direct child documents; if there are none,
			// the Packages root stays empty.
			context.CurrentMainApplication.GetChildDocuments(ref packages, false);
			foreach (IPackageComm package in packages)
			{
				NullProxyViewSpec packageView = new NullProxyViewSpec();
				packageView.Name = package.Name;
				packageView.Description = package.Description;
				packageView.Label = package.Name;
				packageView.SelectedIndex = 1;
				packageView.DataPath = package.GUID;
				packageView.Selected = false;
				parent.Add(packageView);
				// Each package node is filled recursively with the documents beneath it.
				AddChildrenToPath(context, package, packageView);
			}
		}

		/// <summary>
		/// Recursion depth follows document nesting. It stops at documents whose GetChildDocuments
		/// fills an empty list.
		/// </summary>
		void AddChildrenToPath(ICommContext context, IDocumentComm obj, dynamic parent)
		{
			List<IRootDocumentComm> subDocuments = new List<IRootDocumentComm>();
			obj.GetChildDocuments(ref subDocuments, false);
			foreach (var doc in subDocuments)
			{
				NullProxyViewSpec childView = new NullProxyViewSpec();
				childView.Name = doc.Name;
				childView.Description = doc.Description;
				childView.Label = doc.Name;
				childView.SelectedIndex = 2;
				childView.DataPath = doc.GUID;
				// Nested document nodes are marked selected like table nodes, and their DataPath
				// is the document's GUID.
				childView.Selected = true;
				parent.Add(childView);
				AddChildrenToPath(context, doc, childView);
			}
		}
	}
}
