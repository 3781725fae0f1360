/*
 * Keeps an import editor's option flags and enabled states in step with its chosen input type and
 * transform type after a value refresh, then redraws two containers. CanRun lets the script run
 * only for a PostRefreshValues action on an EditorViewSpec target whose front copy is an
 * ImportComm. DoWork fetches that front copy again and checks its type again. It then writes the
 * derived values into the holder objects and view specs, and finally resets and refreshes the
 * "Import" and "Advanced" containers so they show the new values.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
namespace Welvoro.CoolSim.Scripts { 
    [CompiledScript("ImportEditorRefresh")]
    public class ImportEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // ruleResult marks a reason to skip, and each later check runs only while it is still
            // false; the method returns its negation.
            bool ruleResult = false;
            if (!Equals(context.GetDataItem("RuleAction"), "PostRefreshValues")) {
                ruleResult = true;
            }
            dynamic target = context.GetObject("Target");
            if (!ruleResult && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                ruleResult = true;
            }
            if (!ruleResult)
            {
                // This is reached only for a PostRefreshValues action on an EditorViewSpec target,
                // and the front copy's type decides whether this is an import editor.
                var importComm = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(importComm.GetType(), "ImportComm"))
                {
                    ruleResult = true;
                }
            }
            return !ruleResult;
        }
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            var helperApplication = context.CurrentApplication;
            var rootDocument = helperApplication.Session.CurrentContext.CurrentRootDocument;
            var guiSetupAid = ((IGuiSetupAid)target.GetGuiAid());
            dynamic importComm = guiSetupAid.GetFrontCopy(context);
            // This repeats the CanRun type check, so DoWork returns without changing anything for
            // any other kind of editor.
            if (!CommFactory.IsOfType(importComm.GetType(), "ImportComm"))
            {
                return;
            }
            // The Temp and Data holders may be null and are each checked before being written,
            // while the three cached specs fetched next are written directly, so they must exist.
            var csvHoldObject = EditorAid.Temp(guiSetupAid, "CSV", context);
            var xmlHoldObject = EditorAid.Temp(guiSetupAid, "XML", context);
            var xslHoldObject = EditorAid.Temp(guiSetupAid, "XSL", context);
            var directHoldObject = EditorAid.Temp(guiSetupAid, "Direct", context);
            var directXMLHoldObject = EditorAid.Temp(guiSetupAid, "IgnoreRootInXML", context);
            var transformTypeHolder = EditorAid.Data(guiSetupAid, "TransformType", context);
            var importInputType = EditorAid.Data(guiSetupAid, "ImportInputType", context);
            
            var csvCachedSpec = guiSetupAid.GetCachedViewSpec("Placement", context);
            var xmlCachedSpec = guiSetupAid.GetCachedViewSpec("XMLPlacement", context);
            var ignoreRootCachedSpec = guiSetupAid.GetCachedViewSpec("IgnoreRootInXML", context);
            // Any input type other than "CSV", null included, counts as XML: for "XML", isCSV is
            // false, which disables CSV placement and enables the XML placement and ignore-root
            // specs.
            bool isCSV = Equals(importInputType.Value, "CSV");
            
            csvCachedSpec.Enabled = isCSV;
            ignoreRootCachedSpec.Enabled = !isCSV;
            xmlCachedSpec.Enabled = !isCSV;
            if (csvHoldObject != null)
            {
                csvHoldObject.Value = isCSV;
            }
            if (xmlHoldObject != null)
            {
                xmlHoldObject.Value = !isCSV;
            }
            if (directXMLHoldObject != null) {
                directXMLHoldObject.Value = importComm.IgnoreParentInXML;
            }
            if (transformTypeHolder != null)
            {
                // Only "Direct" selects direct mode; any other transform value, null included,
                // sets the XSL holder and enables the Transform File spec.
                bool useXSLType = !Equals(transformTypeHolder.Value, "Direct");
                if (directHoldObject != null)
                {
                    directHoldObject.Value = !useXSLType;
                }
                if (xslHoldObject != null)
                {
                    xslHoldObject.Value = useXSLType;
                }
                var fileXSLSpec = guiSetupAid.GetCachedViewSpec("Transform File", context);
                if (fileXSLSpec != null)
                {
                    fileXSLSpec.Enabled = useXSLType;
                }
            }

            // Calling MinimalReset and then RefreshValues on each container pushes the updated
            // flags into its displayed controls.
            var importComponentsView = guiSetupAid.GetContainerViewSpec("Import", context);
            importComponentsView.MinimalReset(context, true);
            importComponentsView.RefreshValues(context, true);


            var advanced = guiSetupAid.GetContainerViewSpec("Advanced", context);
            advanced.MinimalReset(context, true);
            advanced.RefreshValues(context, true);
        }
    }
}
