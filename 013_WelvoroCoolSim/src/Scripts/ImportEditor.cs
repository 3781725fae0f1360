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
		/// <summary>
		/// The flag "result" means reject, and the method returns its inverse. The script runs only
		/// when RuleAction equals "BuildSpec" and the target is an EditorViewSpec.
		/// </summary>
		public override bool CanRun(ICommContext context)
		{
			bool result = false;
			dynamic tempArg0 = context.GetDataItem("RuleAction");
			// check rule action
			if (!Equals(tempArg0, "BuildSpec"))
			{
				result = true;
			}

			// check target
			dynamic tempArg1 = context.GetObject("Target");

			// target must be an editor view spec
			if (!result && !CommFactory.IsOfType(tempArg1.GetType(), "EditorViewSpec"))
			{
				result = true;
			}

			return !result;

		}


		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");

			dynamic app = context.CurrentApplication;
			dynamic currentRootDocument = app.Session.CurrentContext.CurrentRootDocument;

			IGuiSetupAid guiLibrarySetupAid = target.GetGuiAid();
			dynamic targetCopy = guiLibrarySetupAid.GetFrontCopy(context);
			// If the front copy is not an ImportComm, return before any label, temporary item or
			// view spec is added. The target is then left untouched.
			if (!CommFactory.IsOfType(targetCopy.GetType(), "ImportComm")) {
				return;
			}
			//
			//    In fields we use Uppercase for first character
			//
			guiLibrarySetupAid.AddLabel("CSV", "CSV File");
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
				// All four choice flags and the Ignore Root option start as false.
				BoolComm option = new BoolComm(false);
				option.Name = tempName;
				guiLibrarySetupAid.AddToTemp(option, context);
			}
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
			// No view spec below is bound to "LastInputType". It is only placed in the temporary
			// container.
			StringComm InputType = new StringComm (); 
			InputType.Name = "LastInputType"; 
			guiLibrarySetupAid.AddToTemp(InputType, context); 

			//
			//    Create your top level ViewSpec which drives editor group
			//
			EditorGroupViewSpec advancedGroup = new EditorGroupViewSpec();
			advancedGroup.Name = "Import";
			advancedGroup.Label = "Import Objects";
			advancedGroup.ScrollType = ScrollTypes.Both;
			// The group is added to the target before UpdateContainerViewSpec is called, and the
			// "Advanced" group later follows the same order.
			target.Add(advancedGroup);
			guiLibrarySetupAid.UpdateContainerViewSpec(advancedGroup, context);
			//
			//    Description of CSV type of inputs
			//
			VerticalLayoutViewSpec completeLayout = new VerticalLayoutViewSpec();
			completeLayout.Name = "ImportLayout";
			advancedGroup.Add(completeLayout);
			LineGroupViewSpec csvGroup = new LineGroupViewSpec();
			csvGroup.Name = "Input Group";
			csvGroup.Label = "Input";
			csvGroup.ShowBorder = true;
			completeLayout.Add(csvGroup);
			GridLayoutViewSpec grid2 = new GridLayoutViewSpec();
			grid2.Name = "InputFileTypeChoiceLayout";
			// Height -1 is passed as given. The two 50 percent columns split the row evenly, one
			// radio button per column.
			grid2.Height = -1;
			grid2.NumRows = 1;
			grid2.NumCols = 2;
			csvGroup.Add(grid2);
			// make columns
			grid2.Add(new ColumnViewSpec { Name = "CSVColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
			grid2.Add(new ColumnViewSpec { Name = "XMLColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
		
			//
			//    Setting up input type radio group with 2 radio buttons.
			//
			RadioButtonViewSpec tempSpec01 = new RadioButtonViewSpec();
			tempSpec01.Name = "CSV";
			tempSpec01.TopPadding = 0;
			grid2.Add(tempSpec01);
			guiLibrarySetupAid.UpdateViewSpecForPath("CSV", tempSpec01, context);
			// This places the CSV button in row 0, column 0 of the 1 x 2 grid. The XML button uses
			// column 1. Both must stay inside NumRows by NumCols.
			tempSpec01.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 0 });
			RadioButtonViewSpec tempSpec02 = new RadioButtonViewSpec();
			tempSpec02.Name = "XML";
            tempSpec02.TopPadding = 0;
			grid2.Add(tempSpec02);
			guiLibrarySetupAid.UpdateViewSpecForPath("XML", tempSpec02, context);
			tempSpec02.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 1 });
			FileViewSpec tempSpec0 = new FileViewSpec();
			tempSpec0.Name = "Input File";
			tempSpec0.Label = "...";
			tempSpec0.FileViewType = FileViewSpecType.OpenFile;
			csvGroup.Add(tempSpec0);

			// Input file settings
			guiLibrarySetupAid.UpdateViewSpecForPath("Input File", tempSpec0, context);

			// CSV
			LineGroupViewSpec csvFileGroup = new LineGroupViewSpec();
			csvFileGroup.Name = "CSV Group";
			csvFileGroup.Label = "CSV File";
			csvFileGroup.ShowBorder = true;
			completeLayout.Add(csvFileGroup);
			//
			//    Setting up placement path
			//
			PathViewSpec tempSpec1 = new PathViewSpec();
			tempSpec1.Name = "Placement";
			tempSpec1.Label = "...";
			csvFileGroup.Add(tempSpec1);
			guiLibrarySetupAid.UpdateViewSpecForPath("Placement", tempSpec1, context);
			// The CSV placement browses libraries only.
			InitializePathBrowser(context, tempSpec1, true, false);

			// XML
			LineGroupViewSpec xmlFileGroup = new LineGroupViewSpec();
			xmlFileGroup.Name = "XML Group";
			xmlFileGroup.Label = "Native XML Input";
			xmlFileGroup.ShowBorder = true;
			completeLayout.Add(xmlFileGroup);
			PathViewSpec tempSpec2 = new PathViewSpec();
			tempSpec2.Name = "XMLPlacement";
			tempSpec2.Label = "...";
			xmlFileGroup.Add(tempSpec2);
			guiLibrarySetupAid.UpdateViewSpecForPath("XMLPlacement", tempSpec2, context);
			// The XML placement browses packages only.
			InitializePathBrowser(context, tempSpec2, false, true);
			// Ignore root option
			guiLibrarySetupAid.GetViewSpecForPath("IgnoreRootInXML", xmlFileGroup, true, context);

			//
			//    Description of Advanced features
			//
			EditorGroupViewSpec advFileSpec2 = new EditorGroupViewSpec();
			advFileSpec2.Name = "Advanced";
			advFileSpec2.Label = "Advanced";
			advFileSpec2.ScrollType = ScrollTypes.Both;
			target.Add(advFileSpec2);
			guiLibrarySetupAid.UpdateContainerViewSpec(advFileSpec2, context);
			VerticalLayoutViewSpec completeAdvance = new VerticalLayoutViewSpec();
			completeAdvance.Name = "AdvancedLayout";
			advFileSpec2.Add(completeAdvance);
			LineGroupViewSpec csvTransformation = new LineGroupViewSpec();
			csvTransformation.Name = "Transformation Group";
			csvTransformation.Label = "Transformation";
			csvTransformation.ShowBorder = true;
			completeAdvance.Add(csvTransformation);
			GridLayoutViewSpec grid1 = new GridLayoutViewSpec();
			grid1.Name = "TransformationChoiceLayout";
			grid1.Height = -1;
			grid1.NumRows = 1;
			grid1.NumCols = 2;
			csvTransformation.Add(grid1);
			// COLUMNS
			grid1.Add(new ColumnViewSpec { Name = "DirectColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
			grid1.Add(new ColumnViewSpec { Name = "XSLColumn", ColumnType = ColumnSizeType.Percent, ColumnSize = 50f });
			//
			//    Setting up transformation radio group with 2 radio buttons.
			//
			RadioButtonViewSpec tempSpec11 = new RadioButtonViewSpec();
			// Direct and XSL use the same grid layout as CSV and XML: row 0, columns 0 and 1.
			tempSpec11.Name = "Direct";
            tempSpec11.TopPadding = 0;
			grid1.Add(tempSpec11);
			guiLibrarySetupAid.UpdateViewSpecForPath("Direct", tempSpec11, context);
			tempSpec11.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 0 });
			RadioButtonViewSpec tempSpec12 = new RadioButtonViewSpec();
			tempSpec12.Name = "XSL";
            tempSpec12.TopPadding = 0;
			grid1.Add(tempSpec12);
			guiLibrarySetupAid.UpdateViewSpecForPath("XSL", tempSpec12, context);
			tempSpec12.Add(new GridCellViewSpec { Name = "CellInfo", Row = 0, Column = 1 });
			FileViewSpec tempSpec10 = new FileViewSpec();
			tempSpec10.Name = "Transform File";
			tempSpec10.Label = "...";
			tempSpec10.FileViewType = FileViewSpecType.OpenFile;
			csvTransformation.Add(tempSpec10);

			// Transform file settings
			guiLibrarySetupAid.UpdateViewSpecForPath("Transform File", tempSpec10, context);

			// Analyzer
			EditorAnalyzerViewSpec analyzer = new EditorAnalyzerViewSpec();
			guiLibrarySetupAid.InitializeAnalyzer(analyzer, target, context);
		}

		/// <summary>
		/// The parent is dynamic, so ImageResources and Add are bound at run time. A parent without
		/// them fails only when this runs.
		/// </summary>
		void InitializePathBrowser(ICommContext context, dynamic parent, bool includeLibs, bool showPackages)
		{
			// The three image names form one comma-separated string, in this order.
			parent.ImageResources = "debug_libraries.png,debug_package.png,debug_container.png";
			if (includeLibs)
			{
				// The includeLibs and showPackages flags are independent. Each one that is true
				// adds one top-level node. With both false, only the images are set.
				NullProxyViewSpec browseLibs = new NullProxyViewSpec();
				browseLibs.Label = "Libraries";
				browseLibs.Name = "Libraries";
				// Library and package nodes are created with Selected false, while tables and
				// sub-documents are created with Selected true.
				browseLibs.Selected = false;
				browseLibs.SelectedIndex = 2;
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
			// The libraries are copied into a new list before iterating. If there are no
			// libraries, the Libraries node stays empty.
			IList<ILibraryComm> libs = new List<ILibraryComm>(context.CurrentMainApplication.GetLibraries());
			foreach (ILibraryComm lib in libs)
			{
				NullProxyViewSpec library = new NullProxyViewSpec();
				library.Name = lib.Name;
				library.Description = lib.Description;
				library.Label = lib.Name;
				library.SelectedIndex = 2;
				library.Selected = false;
				// DataPath holds the GUID, not the name. Two entries with the same name still map
				// to different data paths.
				library.DataPath = lib.GUID;
				parent.Add(library);
				List<ILibraryTableComm> tables = new List<ILibraryTableComm>();
				// The tables are filled through a ref list. A library with no tables gets a node
				// with no children.
				lib.GetChildDocuments(ref tables, false);
				foreach (ILibraryTableComm table in tables) {
					NullProxyViewSpec tableView = new NullProxyViewSpec();
					tableView.Name = table.Name;
					tableView.Description = table.Description;
					tableView.Label = table.Name;
					tableView.SelectedIndex = 0;
					tableView.Selected = true;
					tableView.DataPath = table.GUID;
					// Only one level, library then table, is shown for libraries. Packages are
					// walked to any depth.
					library.Add(tableView);
				}
			}
		}

		void AddDocumentsToPath(ICommContext context, dynamic parent)
		{
			List<IPackageComm> packages = new List<IPackageComm>();
			context.CurrentMainApplication.GetChildDocuments(ref packages, false);
			foreach (IPackageComm package in packages)
			{
				NullProxyViewSpec p = new NullProxyViewSpec();
				p.Name = package.Name;
				p.Description = package.Description;
				p.Label = package.Name;
				p.SelectedIndex = 1;
				p.DataPath = package.GUID;
				p.Selected = false;
				parent.Add(p);
				// Each package is added to the tree before its children are filled in below it.
				AddChildrenToPath(context, package, p);
			}
		}

		/// <summary>
		/// This is recursive. It stops at documents whose GetChildDocuments returns an empty list,
		/// and depth follows the document tree.
		/// </summary>
		void AddChildrenToPath(ICommContext context, IDocumentComm obj, dynamic parent)
		{
			List<IRootDocumentComm> subDocuments = new List<IRootDocumentComm>();
			obj.GetChildDocuments(ref subDocuments, false);
			foreach (var doc in subDocuments)
			{
				NullProxyViewSpec c = new NullProxyViewSpec();
				c.Name = doc.Name;
				c.Description = doc.Description;
				c.Label = doc.Name;
				c.SelectedIndex = 2;
				c.DataPath = doc.GUID;
				c.Selected = true;
				parent.Add(c);
				// This recurses into the child's own sub-documents, so the nodes mirror the tree
				// from this document downward.
				AddChildrenToPath(context, doc, c);
			}
		}
	}
}
