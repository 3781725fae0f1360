/*
 * Copies the state of a PDU being edited into its editor's fields after the editor refreshes its
 * values, then redraws the editor's sections. CanRun admits only the "PostRefreshValues" rule
 * action, on an editor view spec whose front copy is a PDU. DoWork fetches the target and front
 * copy again and checks the PDU type a second time. It then derives start points from size and
 * translation and copies flow, temperature and heat values with their units. Next it switches the
 * turning vane and plug fan controls and limits the library reference lookup to PDU entries. Last,
 * it resets and refreshes five named containers.
 */
namespace Welvoro.CoolSim.Scripts
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Graphics.Extensions;
    using Welvoro.Comm.Graphics.Interfaces;
    using Welvoro.Comm.Utils;
    using Welvoro.RSFLib;
    using System;
    using System.Drawing;

    [CompiledScript("PDUEditorRefresh")]
    public class PDUEditorRefresh : CompiledScriptEntry
    {
        /// <summary>
        /// The three checks run in order through one flag, so each later check is skipped once an
        /// earlier one fails. As a result, GetType and GetGuiAid are called on the target only when
        /// the rule action matched.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool doNotRun = false;

            dynamic actions = context.GetDataItem("RuleAction");
            // The static object.Equals compares by value here because string overrides Equals, so
            // only an action equal to "PostRefreshValues" passes.
            if (!Equals(actions, "PostRefreshValues"))
            {
                doNotRun = true;
            }

            dynamic target = context.GetObject("Target");
            if (!doNotRun && (!(CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))))
            {
                doNotRun = true;
            }

            if (!doNotRun)
            {
                IGuiSetupAid guiAid = target.GetGuiAid();
                // The front copy is fetched only after the target is known to be an editor view
                // spec, since GetGuiAid is called on the dynamic target.
                dynamic pdu = guiAid.GetFrontCopy(context);
                if (!(CommFactory.IsOfType(pdu.GetType(), "PDU")))
                {
                    doNotRun = true;
                }
            }

            return (!doNotRun);
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");

            IGuiSetupAid guiAid = target.GetGuiAid();
            dynamic pdu = guiAid.GetFrontCopy(context);

            if (CommFactory.IsOfType(pdu.GetType(), "PDU"))
            {
                var sizeX = EditorAid.Data(guiAid, "Size.X",
                    context).Value;

                var sizeY = EditorAid.Data(guiAid, "Size.Y",
                    context).Value;

                var sizeZ = EditorAid.Data(guiAid, "Size.Z",
                    context).Value;

                var translationX = EditorAid.Data(guiAid, "Transform.Translation.X",
                    context).Value;

                var translationY = EditorAid.Data(guiAid, "Transform.Translation.Y",
                    context).Value;

                var translationZ = EditorAid.Data(guiAid, "Transform.Translation.Z",
                    context).Value;

                // Translation is treated as the centre of the box, so each start coordinate is
                // half a size below it; for example, translation X 2.0 and size X 1.0 give Start
                // Point X 1.5.
                var startX = translationX - (sizeX * 0.5);
                var startY = translationY - (sizeY * 0.5);
                var startZ = translationZ - (sizeZ * 0.5);

                EditorAid.Temp(guiAid, "Start Point X",
                    context).Value = startX;

                EditorAid.Temp(guiAid, "Start Point Y",
                    context).Value = startY;

                EditorAid.Temp(guiAid, "Start Point Z",
                    context).Value = startZ;

                // The End Point fields receive the raw sizes, not start plus size; with size X
                // 1.0, End Point X holds 1.0 whatever the translation is.
                EditorAid.Temp(guiAid, "End Point X",
                    context).Value = sizeX;

                EditorAid.Temp(guiAid, "End Point Y",
                    context).Value = sizeY;

                EditorAid.Temp(guiAid, "End Point Z",
                    context).Value = sizeZ;
                //--  Values Transferred  -  --

                var flowRate = EditorAid.Data(guiAid, "Flow Rate",
                    context);

                var deltaT = EditorAid.Data(guiAid, "DeltaT",
                    context);

                var heatLoad = EditorAid.Data(guiAid, "Heat Load",
                    context);

                // Each value is copied together with its preferred units, so the editor field
                // shows the number in the same units the PDU keeps.
                flowRate.Value = pdu.FlowRate.Value;

                flowRate.PreferredUnits = pdu.FlowRate.PreferredUnits;

                deltaT.Value = pdu.DeltaT.Value;

                deltaT.PreferredUnits = pdu.DeltaT.PreferredUnits;

                heatLoad.Value = pdu.HeatLoad.Value;

                heatLoad.PreferredUnits = pdu.HeatLoad.PreferredUnits;

                EditorAid.Temp(guiAid, "NumberOfIo",
                    context).Value = pdu.NumberOfIO.Value;

                var useTurningVane = EditorAid.Data(guiAid, "Turning Vane",
                    context);

                var TVheightView = guiAid.GetCachedViewSpec("Turning Vane Height",
                    context);

                var usePlugFan = EditorAid.Data(guiAid, "Plug Fan",
                    context);

                var PFheightView = guiAid.GetCachedViewSpec("Plug Fan Height",
                    context);

                var PFdiaView = guiAid.GetCachedViewSpec("Plug Fan Diameter",
                   context);

                var viewSpec = guiAid.GetCachedViewSpec("Standard",
                    context);

                var viewData = EditorAid.Data(guiAid, "Standard",
                    context);
                //--  Cached View Specs and Data Items  --
                
                if (pdu.UseTurningVane)
                {
                    // UseTurningVane is checked first and wins, so when it is set the plug fan
                    // fields are disabled and cleared even if UsePlugFan is also true.
                    PFheightView.Enabled = false;
                    PFdiaView.Enabled = false;
                    usePlugFan.Value = false;
                    TVheightView.Enabled = true;
                    useTurningVane.Value = true;
                }
                else
                {
                    if (pdu.UsePlugFan)
                    {
                        usePlugFan.Value = true;
                        PFheightView.Enabled = true;
                        PFdiaView.Enabled = true;
                        TVheightView.Enabled = false;
                        useTurningVane.Value = false;

                        var PFDiaData = EditorAid.Data(guiAid, "Plug Fan Diameter",
                    context);

                        var PFHeightData = EditorAid.Data(guiAid, "Plug Fan Height",
                    context);

                        // With no plug fans present, both fields fall back to 0.25. Otherwise the
                        // first fan supplies them, its radius doubled into a diameter; for
                        // example, radius 0.2 gives diameter 0.4.
                        if (pdu.PlugFans.Count == 0)
                        {
                            PFDiaData.Value = 0.25;

                            PFHeightData.Value = 0.25;
                        }
                        else
                        {
                            PFDiaData.Value = pdu.PlugFans[0].CylinderRadius.Value * 2.0;

                            PFHeightData.Value = pdu.PlugFans[0].CylinderHeight.Value;
                        }
                    }
                    else
                    {
                        // When neither option is set, the "Standard" data item is set true and its
                        // view refreshed, and every turning vane and plug fan control is disabled
                        // and cleared.
                        viewData.Value = true;
                        viewSpec.RefreshValues(context, true);
                        usePlugFan.Value = false;
                        PFheightView.Enabled = false;
                        PFdiaView.Enabled = false;
                        TVheightView.Enabled = false;
                        useTurningVane.Value = false;
                    }
                    
                }

                // The cast throws InvalidCastException if the cached "ReferenceId" view spec is
                // not a LibraryReferenceViewSpec.
                var referenceIdView = (LibraryReferenceViewSpec)guiAid.GetCachedViewSpec("ReferenceId", context);
                // Together these three fields filter library entries on the Type column equal to
                // "PDU" and name the columns listed for each entry.
                referenceIdView.WhereFields = "Type";
                referenceIdView.WhereColumnFields = "GUID,Name,MakerName,ModelName,Size.X,Size.Y,Size.Z,Type";
                referenceIdView.WhereValueFields = "PDU";

                // Called after every data and temp item above is written, so it sees the PDU and
                // the updated editor state together.
                EditorSnap.Refresh(guiAid, pdu, context);
                
                // -- GENERAL -- 

                var generalContainer = guiAid.GetContainerViewSpec("General", context);
                // The five sections, General, Geometry, Specifications, Library and Advanced, each
                // get the same Reset then RefreshValues pair with true. This comes after all data
                // items and enabled flags are set, so the containers are refreshed from the values
                // written above.
                generalContainer.Reset(context, true);
                generalContainer.RefreshValues(context, true);

                // - GEOMETRY - 

                var geometryContainer = guiAid.GetContainerViewSpec("Geometry", context);
                geometryContainer.Reset(context, true);
                geometryContainer.RefreshValues(context, true);

                // - SPECIFICATIONS -

                var specificationsContainer = guiAid.GetContainerViewSpec("Specifications", context);
                specificationsContainer.Reset(context, true);
                specificationsContainer.RefreshValues(context, true);

                // - LIBRARY -

                var libraryContainer = guiAid.GetContainerViewSpec("Library", context);
                libraryContainer.Reset(context, true);
                libraryContainer.RefreshValues(context, true);

                // - ADVANCED - 

                var advancedContainer = guiAid.GetContainerViewSpec("Advanced", context);
                advancedContainer.Reset(context, true);
                advancedContainer.RefreshValues(context, true);
            }
        }
     }
}
