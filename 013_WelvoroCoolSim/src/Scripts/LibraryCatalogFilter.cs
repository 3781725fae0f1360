/*
 * Fills a filter tree and up to three combo labels for the library table that the surrounding
 * browser currently shows. CanRun limits the script to refresh and activate actions on the
 * LibraryFilter control. DoWork reads the library and table names from the parent browser, then
 * rebuilds the tree from the table's filter catalog, three levels deep. Each non-empty level
 * starts with an "Any" node.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Raph = Welvoro.RSFLib;

namespace Welvoro.CoolSim.Scripts {
	[CompiledScript("LibraryCatalogFilter")]
	public class LibraryCatalogFilter: CompiledScriptEntry {

		private const string TreeType="Welvoro.Comm.Gui.ViewSpecs.TreeItemViewSpec";
		private const string AnyProps="Name=Any,Label=Any";
		/// <summary>
		/// Returns true only when the action is PostRefreshValues or Activate and the target is
		/// named LibraryFilter. For example, Activate on a control named Other sets run to true, so
		/// the method returns false.
		/// </summary>
		public override bool CanRun(ICommContext context) {
			string action=RuleAid.Action(context.GetDataItem("RuleAction"));
			bool run=action!="PostRefreshValues" && action!="Activate";
			ICommBase target=context.GetObject("Target");
			if (!run && target.Name!="LibraryFilter") {
				run=true;
			}	
			return !run;
		}

		public override void DoWork(ICommContext context) {
			dynamic app=context.CurrentApplication;
			dynamic target=context.GetObject("Target");
			dynamic prnt=target.GetCommParentByName("LibraryBrowser");
			if (prnt==null) {
				prnt=target.GetCommParentByName("ReferenceId");
			}
			string lib=prnt.CurrentLibraryName;
			string tab=prnt.CurrentTableName;
			// Returning here leaves the existing tree and labels as they were, because they are
			// only cleared below.
			if (lib==null || tab==null || lib.Length<=0 || tab.Length<=0) {
				return;
			}
			dynamic table=app.GetLibrary(lib)[tab];
			dynamic cat=table.Filter;
			target.Clear<IViewSpec>();
			target.ComboLabel1="";
			target.ComboLabel2="";
			target.ComboLabel3="";
			string filter=(string)table.FilterFields;
			
			List<string> flist=StringUtilities.SplitByComma(filter);		
			// Only the first three filter fields get labels; any further fields are ignored.
			if (flist.Count>0) {
				target.ComboLabel1=header(app, flist[0], context);
			}
			if (flist.Count>1) {
				target.ComboLabel2=header(app, flist[1], context);
			}
			if (flist.Count>2) {
				target.ComboLabel3=header(app, flist[2], context);
			}
			bool first=true;	
			// The "Any" node is added only once a first field exists, so an empty catalog leaves
			// the tree empty.
			foreach (dynamic catalogField in cat) {
				if (first) {
					first=false;
					target.AddChildViewSpec(TreeType, AnyProps);
				}
				// Only top-level field nodes carry a DataPath, which is set to the parent's GUID.
				string specs="Name="+Py.Cat(catalogField.Name)+",Label="+Py.Cat(catalogField.Name)+",DataPath="+Py.Cat(prnt.GUID);
				dynamic fieldNode=target.AddChildViewSpec(TreeType, specs);				
				bool other=false;
				foreach (dynamic lu in catalogField) {
					if (!other) {
						other=true;
						fieldNode.AddChildViewSpec(TreeType, AnyProps);
					}
					dynamic lookupNode=fieldNode.AddChildViewSpec(TreeType, "Name="+Py.Cat(lu.Name)+",Label="+Py.Cat(lu.Name));
					bool last=false;
					foreach (dynamic subField in lu) {
						if (!last) {
							last=true;
							lookupNode.AddChildViewSpec(TreeType, AnyProps);
						}
						lookupNode.AddChildViewSpec(TreeType, "Name="+Py.Cat(subField.Name)+",Label="+Py.Cat(subField.Name));
					}
				}
			}
		}

		/// <summary>
		/// Looks up the field's en-US localized text and appends a colon.
		/// </summary>
		private static string header(dynamic app, string field, ICommContext context) {
			return Py.Cat((string)app.GetDataSystem(context).GetLocalizationItem(field, true, "", "", "", -1, "en-US", context))+":";
		}
	}
}
