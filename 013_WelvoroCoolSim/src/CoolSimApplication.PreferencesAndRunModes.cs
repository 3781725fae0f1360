/*
 * Builds the application's preference tree at startup and provides the helpers that read and write
 * it, all through the container entry "Preferences" cast to IPreferencesComm. In
 * InitializePreferences, the last boolean of each Add call is false when the call only declares a
 * default. It is true wherever the code writes a new value, and the mode setters and
 * writeRecentList also pass true to persist changes. Recent-file lists are kept as numbered string
 * preferences: GetRecentList reads them, and writeRecentList rewrites every slot. Closing a
 * package can prompt the user to save. CloseOut stores preferences, announces shutdown, and closes
 * each subsystem, leaving the message system until last so it can log failures from the others.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using System.Windows.Forms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Utils;
using System.IO;
using System.Reflection;
using System.Diagnostics;

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {
        /// <summary>
        /// Registers every group and default, reads a few stored values back to decide later steps,
        /// and passes the saved startup arguments to addArg. Each read comes after the call that
        /// registers the same key.
        /// </summary>
        public override void InitializePreferences(Comm.Context.ICommContext context)
        {
            // Set before anything else because the unit loops below filter systems and quantities
            // by this category.
            UnitsCategory = "Flow1";
            base.InitializePreferences(context);
            IPreferencesComm theApplicationPreferences = (IPreferencesComm)this["Preferences"];
            theApplicationPreferences.AddPreferenceStringValue("General", "Working Directory", "$(COOLSIM_WORKAREA)", false, context);

            theApplicationPreferences.AddPreferenceStringValue("General", "CoolSim Library Path", "$(COOLSIM_LIBRARIES)", false, context);

            theApplicationPreferences.AddPreferenceStringValue("General", "User Library Path", "$(COOLSIM_USER_LIBRARIES)", false, context);

            theApplicationPreferences.AddPreferenceBooleanValue("General", "Open Editor On Drag", false, false, context);
            bool isVendorSupport = false;
            bool isDebug = false;
            bool isDebugGUI = false;
            bool isDebugGUILayout = false;
            bool isDebugGraphics = false;
            bool isDisableTimers = false;
            bool isDebugStatusBar = false;
            bool isBeta = false;
            bool isNewReport = false;
            bool isSwitchRotate = false;

            theApplicationPreferences.AddPreferenceBooleanValue("Advanced/Beta", "Beta Mode", isBeta, false, context);
            bool isBetaMode = theApplicationPreferences.GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);
            bool isAdminMode = theApplicationPreferences.GetPreferenceAsBool("Advanced/Session", "Admin", context);
            // IsRunningInBetaMode reads "Advanced/Beta"/"Beta Mode", so this check must stay after
            // that preference is registered. In beta mode, New Report is written with the true
            // flag, so it is set to true on every start.
            if (IsRunningInBetaMode(context))
            {
                theApplicationPreferences.AddPreferenceBooleanValue("Advanced/New Report", "New Report", true, true, context);
            }

            // The first operand is a local fixed at false, so the flag given to the Debug group is
            // the stored Admin value read above.
            theApplicationPreferences.AddGroup("Debug", (isVendorSupport || isAdminMode), context);

            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "Debug Mode", isDebug, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "GUI Debug Mode", isDebugGUI, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "GUI Layout Debug Mode", isDebugGUILayout, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "Graphics Debug Mode", isDebugGraphics, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "Disable Timers", isDisableTimers, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "Status Bar Diagnostics", isDebugStatusBar, false, context);
            // Dock Monitors takes its default from the local isDebug, which is false, not from the
            // stored Debug Mode value.
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "Dock Monitors", isDebug, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Debug", "View RSF Script Output", false, false, context);

            StringComm debugInspectionMethodLayout = new StringComm();
            debugInspectionMethodLayout.Name = "GUI Layout Color Type";
            // The choices are the enum's member names, so the default "GuiEnabledDepth" has to
            // stay one of those names.
            List<string> debugInspectionMethodLayoutVals = new List<string>(Enum.GetNames(typeof(Comm.Gui.Interfaces.ControlProxyDebugInspectionMethods)));
            debugInspectionMethodLayout.AcceptableValues = debugInspectionMethodLayoutVals;
            debugInspectionMethodLayout.Value = "GuiEnabledDepth";
            theApplicationPreferences.AddPreferenceObject("Debug", debugInspectionMethodLayout, false, context);

            theApplicationPreferences.AddPreferenceBooleanValue("General", "Keep Editors Synchronized", true, false, context);


            StringComm theObjectInsertPosition = new StringComm();
            theObjectInsertPosition.Name = "Object Insert Position";
            // As above, the default "Center" has to stay a member name of
            // ObjectInsertPlacementAdjustment.
            List<string> allowableObjectInsertPositions = new List<string>(Enum.GetNames(typeof(Comm.Graphics.Interfaces.ObjectInsertPlacementAdjustment)));
            theObjectInsertPosition.AcceptableValues = allowableObjectInsertPositions;
            theObjectInsertPosition.Value = "Center";
            theApplicationPreferences.AddPreferenceObject("General", theObjectInsertPosition, false, context);

            StringComm theUnitsPreference = new StringComm();
            theUnitsPreference.Name = "Default Unit System";
            List<string> allowableValues = new List<string>();

            // Each system triplet adds its First element as a choice when its Third element equals
            // the category. A null or empty category admits every system.
            foreach (CBTriplet<string, string, string> item in UnitsManager.Instance.GetSystems())
            {
                if (String.IsNullOrEmpty(UnitsCategory) || item.Third == UnitsCategory)
                {
                    allowableValues.Add(item.First);
                }
            }
            // Because "Custom Units" is appended after the loop, the list is never empty. Index 0
            // is therefore the first matching system, or "Custom Units" when no system matches.
            allowableValues.Add("Custom Units");

            theUnitsPreference.AcceptableValues = allowableValues;
            theUnitsPreference.Value = allowableValues[0];
            theApplicationPreferences.AddPreferenceObject("General/Units", theUnitsPreference, false, context);

            theApplicationPreferences.AddPreferenceBooleanValue("General/Units", "Force Default Units", false, false, context);

            String lengthS = "in";
            // Adds one preference per quantity name in the category, each offering that quantity's
            // units as choices. The default is element 0, except for "Temperature" and
            // "RelativeTemparature", which take element 1. For example, units ["a","b","c"] give a
            // default of "a" normally and "b" for those two quantities.
            foreach (string quantityType in UnitsManager.Instance.GetQuantityDisplayNames(UnitsCategory).Keys)
            {
                StringComm theTypeUnitsPreference = new StringComm();
                theTypeUnitsPreference.Name = quantityType;
                List<string> unitsForType = new List<string>();
                foreach (string unitstring in UnitsManager.Instance.GetUnits(quantityType, UnitsCategory))
                {
                    unitsForType.Add(unitstring);
                }
                theTypeUnitsPreference.AcceptableValues = unitsForType;
                int index = 0;
                if (quantityType == "Temperature" || quantityType == "RelativeTemparature")
                {
                    index = 1;
                }
                // lengthS stays "in" unless the category has a "Length" quantity; in that case it
                // becomes that quantity's default unit. The snap distances below are declared in
                // lengthS.
                if (quantityType == "Length")
                {
                    lengthS = unitsForType[index];
                }
                theTypeUnitsPreference.Value = unitsForType[index];
                theApplicationPreferences.AddPreferenceObject("General/Units", theTypeUnitsPreference, false, context);
            }

            theApplicationPreferences.AddGroup("Graphics/Snap", true, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Graphics/Snap", "Use Automatic Snap", false, false, context);
            // X and Z precision share the same nonzero default, while Y defaults to 0.
            theApplicationPreferences.AddPreferenceDoubleValue("Graphics/Snap", "Snap To Precision X", 0.0762, 0, 3, "Length", lengthS, false, context);
            theApplicationPreferences.AddPreferenceDoubleValue("Graphics/Snap", "Snap To Precision Y", 0, 0, 3, "Length", lengthS, false, context);
            theApplicationPreferences.AddPreferenceDoubleValue("Graphics/Snap", "Snap To Precision Z", 0.0762, 0, 3, "Length", lengthS, false, context);

            // Start offsets default to 0 on every axis.
            theApplicationPreferences.AddPreferenceDoubleValue("Graphics/Snap", "Snap Start Offset X", 0, 0, 0, "Length", lengthS, false, context);
            theApplicationPreferences.AddPreferenceDoubleValue("Graphics/Snap", "Snap Start Offset Y", 0, 0, 0, "Length", lengthS, false, context);
            theApplicationPreferences.AddPreferenceDoubleValue("Graphics/Snap", "Snap Start Offset Z", 0, 0, 0, "Length", lengthS, false, context);

            theApplicationPreferences.AddPreferenceStringValue("Authentication", "CSF Key 1", "", false, context);
            theApplicationPreferences.AddPreferenceStringValue("Authentication", "CSF Key 2", "", false, context);

            // The RSFLib_URL environment variable, when set, replaces the built-in default
            // address.
            theApplicationPreferences.AddPreferenceStringValue("RSF", "RSF URL", Environment.GetEnvironmentVariable("RSFLib_URL") ?? "https://rsolve.ansys.com/fluent/services/MsgApi?wsdl", false, context);

            theApplicationPreferences.AddPreferenceStringValue("RSF", "Queue Prefix", "rsf_normal", false, context);
            theApplicationPreferences.AddPreferenceStringValue("RSF", "RSF Application", "coolsim400", false, context);
            theApplicationPreferences.AddPreferenceStringValue("RSF", "Fluent Journal File Name", "run_406.csh", false, context);
            theApplicationPreferences.AddPreferenceStringValue("RSF", "Fluent Journal File Directory", "$COOL_PRE_ROOT/CoolSimScripts_406/", false, context);

            // Reads back the stored journal values after their defaults are registered. If the
            // stored directory contains "403", the file name is rewritten to its default with the
            // true flag. If the stored file name contains "403", the directory is rewritten. Each
            // test reads one preference and rewrites the other.
            string fileName = theApplicationPreferences.GetPreferenceAsString("RSF", "Fluent Journal File Name", context);
            string homeDir = theApplicationPreferences.GetPreferenceAsString("RSF", "Fluent Journal File Directory", context);
            if(homeDir.Contains("403"))
            {
                theApplicationPreferences.AddPreferenceStringValue("RSF", "Fluent Journal File Name", "run_406.csh", true, context);
            }
            if(fileName.Contains("403"))
            {
                theApplicationPreferences.AddPreferenceStringValue("RSF", "Fluent Journal File Directory", "$COOL_PRE_ROOT/CoolSimScripts_406/", true, context);
            }

            // Registered with the true flag and 1 for all three numbers, so CPUs is written as 1
            // on every start.
            theApplicationPreferences.AddPreferenceIntegerValue("RSF", "CPUs", 1, 1, 1, true, context);
            theApplicationPreferences.AddPreferenceStringValue("RSF", "Stack Size", ";--s=100000;--cl= -h10000000", false, context);
            theApplicationPreferences.AddPreferenceStringValue("RSF", "Fluent Dim", "3d", false, context);

            theApplicationPreferences.AddGroup("CoolSim RSF", true, context);
            string scriptFilePath = "405";
            StringComm scriptFilePathOption = new StringComm();
            scriptFilePathOption.Name = "scriptFile Path";
            theApplicationPreferences.AddPreferenceStringValue("CoolSim RSF", "Script File Path", scriptFilePath, false, context);

            StringComm rsfOptions = new StringComm();
            rsfOptions.Name = "CoolSim RSF Options";
            List<string> rsfCommands = new List<string>();
            rsfCommands.Add("GridCoreRSF");
            rsfOptions.AcceptableValues = rsfCommands;
            rsfOptions.Value = rsfCommands[0];
            // GridCoreRSF is the only choice, so the value read back into modelPath can only be
            // that name or whatever the store already holds.
            theApplicationPreferences.AddPreferenceObject("CoolSim RSF", rsfOptions, false, context);
            string modelPath = theApplicationPreferences.GetPreferenceAsString("CoolSim RSF", "CoolSim RSF Options", context);

            theApplicationPreferences.AddGroup("Graphics/Default Naming", true, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Graphics/Default Naming", "Use Custom Naming", true, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Graphics/Default Naming", "Force Upper Case", false, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Graphics/Default Naming", "Start At Zero", true, false, context);
            theApplicationPreferences.AddPreferenceBooleanValue("Graphics/Default Naming", "Remove Spaces", true, false, context);
            // The expression splits a name like "Fan_12" into "Fan" and "12", and the format
            // "{0}_{1}" joins them back. Names built with the format therefore match the
            // expression.
            theApplicationPreferences.AddPreferenceStringValue("Graphics/Default Naming", "Regular Expression Match", @"^(.+)_(\d+)$", false, context);
            theApplicationPreferences.AddPreferenceStringValue("Graphics/Default Naming", "Format", @"{0}_{1}", false, context);



            theApplicationPreferences.AddPreferenceBooleanValue("Graphics/Mouse Buttons", "Switch rotate on Middle Mouse Button", isSwitchRotate, false, context);
            bool isSwitchRotateBool = theApplicationPreferences.GetPreferenceAsBool("Graphics/Mouse Buttons", "Switch rotate on Middle Mouse Button", context);



            // Up to five stored lines, Line1 to Line5, under "Startup/Args" are each split on
            // spaces and collected into one list in line order.
            List<string> startupArgs = new List<string>(StringUtilities.SplitByChar(theApplicationPreferences.GetPreferenceAsString("Startup/Args", "Line1", context), ' '));
            startupArgs.AddRange(StringUtilities.SplitByChar(theApplicationPreferences.GetPreferenceAsString("Startup/Args", "Line2", context), ' '));
            startupArgs.AddRange(StringUtilities.SplitByChar(theApplicationPreferences.GetPreferenceAsString("Startup/Args", "Line3", context), ' '));
            startupArgs.AddRange(StringUtilities.SplitByChar(theApplicationPreferences.GetPreferenceAsString("Startup/Args", "Line4", context), ' '));
            startupArgs.AddRange(StringUtilities.SplitByChar(theApplicationPreferences.GetPreferenceAsString("Startup/Args", "Line5", context), ' '));

            foreach (string argument in startupArgs)
            {
                // Empty tokens are skipped, so blank or unset lines pass nothing to addArg.
                if (!String.IsNullOrEmpty(argument))
                {
                    addArg(argument, context);
                }
            }
            
            theApplicationPreferences.AddGroup("Advanced/Session" ,true, context);
            // Default of 5 days, with 1 and 3650 (365 * 10) as the other two bounds.
            theApplicationPreferences.AddPreferenceIntegerValue("Advanced/Session", "Days To Recycle", 5, 1, 365 * 10, false, context);
            Comm.Gui.ViewSpecs.ButtonViewSpec locationButton = new Comm.Gui.ViewSpecs.ButtonViewSpec();
            locationButton.Name = "Location";
            locationButton.Width = 100;
            theApplicationPreferences.AddPreferenceObject("Advanced/Session", locationButton, false, context);

            theApplicationPreferences.AddPreferenceBooleanValue("Advanced/Report in Chinese", "Report in Chinese", false, false, context);

            theApplicationPreferences.AddGroup("Advanced/Snapping Parameter", true, context);
            // Default 0.0833, with 0 and 2 as the other two numbers.
            theApplicationPreferences.AddPreferenceDoubleValue("Advanced/Snapping Parameter", "Snapping Value (in Ft)", 0.0833, 0, 2, false, context);

            // Turn on CVF is registered only in beta mode. The read just below runs in every mode.
            if (IsRunningInBetaMode(context))
            {
                theApplicationPreferences.AddPreferenceBooleanValue("Advanced/3D File Format", "Turn on CVF", false, false, context);
            }
            bool CVF = theApplicationPreferences.GetPreferenceAsBool("Advanced/3D File Format", "Turn on CVF", context);

            theApplicationPreferences.AddPreferenceBooleanValue("Advanced/LoadTime", "Optimize load time", false, false, context);

            StringComm tabType = new StringComm();
            tabType.Name = "Tab Type";
            List<string> tabTypes = new List<string>();
            foreach (string name in Enum.GetNames(typeof(TabDisplayStyles)))
            {
                tabTypes.Add(name);
            }
            tabType.AcceptableValues = tabTypes;
            tabType.Value = "Angled";

            // Both recent-list groups take the stored beta flag read near the top of this method.
            theApplicationPreferences.AddGroup("File/Recent List", isBetaMode, context);
            theApplicationPreferences.AddPreferenceBooleanValue("File/Recent List", "Clear All On Restart", false, false, context);

            // When Clear All On Restart is true, the flag is rewritten to false so the clearing
            // happens once. Each slot is then registered with "" and the true flag, which blanks
            // every entry. With a maximum of 15, slots c_RecentFileItemPrefix+1 to +15 are
            // touched; a maximum of 0 registers none.
            bool clearOnRestartRecentFiles = theApplicationPreferences.GetPreferenceAsBool("File/Recent List", "Clear All On Restart", context);
            theApplicationPreferences.AddPreferenceIntegerValue("File/Recent List", "Max Number Of Recent Items", 15, 0, 999, false, context);

            int maxHistory = theApplicationPreferences.GetPreferenceAsInt("File/Recent List", "Max Number Of Recent Items", context);
            if (clearOnRestartRecentFiles)
            {
                theApplicationPreferences.AddPreferenceBooleanValue("File/Recent List", "Clear All On Restart", false, true, context);
            }
            for (int i = 0; i < maxHistory; i++)
            {
                theApplicationPreferences.AddPreferenceStringValue("File/Recent List", c_RecentFileItemPrefix + (i + 1), "", clearOnRestartRecentFiles, context);
            }

            theApplicationPreferences.AddGroup("File/Recent Import List", isBetaMode, context);
            theApplicationPreferences.AddPreferenceBooleanValue("File/Recent Import List", "Clear All On Restart", false, false, context);
            // Same steps as the file list, with its own clear flag and maximum for the import
            // group.
            bool clearOnRestartVisioRecentFiles = theApplicationPreferences.GetPreferenceAsBool("File/Recent Import List", "Clear All On Restart", context);
            theApplicationPreferences.AddPreferenceIntegerValue("File/Recent Import List", "Max Number Of Recent Items", 15, 0, 999, false, context);
            int maxVisioHistory = theApplicationPreferences.GetPreferenceAsInt("File/Recent Import List", "Max Number Of Recent Items", context);
            if (clearOnRestartVisioRecentFiles)
            {
                theApplicationPreferences.AddPreferenceBooleanValue("File/Recent Import List", "Clear All On Restart", false, true, context);
            }
            for (int i = 0; i < maxVisioHistory; i++)
            {
                theApplicationPreferences.AddPreferenceStringValue("File/Recent Import List", c_RecentFileItemPrefix + (i + 1), "", clearOnRestartVisioRecentFiles, context);
            }
            theApplicationPreferences.AddPreferenceBooleanValue("Suplemental Cooler", "Suplemental Cooler", isNewReport, false, context);

           
            // This local is always false, so the Read Messages group always receives false.
            bool displayPowerViewOnQueryResultsOpen = false;
            theApplicationPreferences.AddGroup("Messages/Read Messages", displayPowerViewOnQueryResultsOpen, context);

        }

        /// <summary>
        /// Reads slots 1 to the stored maximum in order, skipping any slot that is not registered.
        /// The collected strings, with the maximum, go to RecentFiles.Clean, whose result is
        /// returned. A maximum of 0 hands Clean an empty list.
        /// </summary>
        public virtual List<string> GetRecentList(string group, ICommContext context)
        {
            IPreferencesComm applicationPreferences = (IPreferencesComm)this["Preferences"];
            List<string> recentFiles = new List<string>();
            int maxRecentItems = applicationPreferences.GetPreferenceAsInt(group, "Max Number Of Recent Items", context);
            for (int i = 1; i < maxRecentItems + 1; i++)
            {
                string recentFile = c_RecentFileItemPrefix + i;
                if (applicationPreferences.HasPreference(group, recentFile, context))
                {
                    recentFiles.Add(applicationPreferences.GetPreferenceAsString(group, recentFile, context));
                }
            }
            return RecentFiles.Clean(recentFiles, maxRecentItems);
        }

        /// <summary>
        /// Null, empty or whitespace-only paths are ignored.
        /// </summary>
        public virtual void AddToRecentList(string group, string path, ICommContext context)
        {
            if (string.IsNullOrWhiteSpace(path))
                return;

            int maxCount = ((IPreferencesComm)this["Preferences"]).GetPreferenceAsInt(group, "Max Number Of Recent Items", context);
            // Pushes the path onto the current list, capped at the group's maximum, and rewrites
            // every slot from the result.
            writeRecentList(group, RecentFiles.Push(GetRecentList(group, context), path, maxCount), context);
        }

        /// <summary>
        /// No blank-path check here; the current list goes through RecentFiles.Remove and then the
        /// slots are rewritten.
        /// </summary>
        public virtual void RemoveFromRecentList(string group, string path, ICommContext context)
        {
            int maxCount = ((IPreferencesComm)this["Preferences"]).GetPreferenceAsInt(group, "Max Number Of Recent Items", context);
            writeRecentList(group, RecentFiles.Remove(GetRecentList(group, context), path, maxCount), context);
        }

        /// <summary>
        /// Writes exactly maxRecentItems one-based slots with the true flag, so slots past the end
        /// of the list are cleared. Example: a maximum of 3 and list ["a","b"] give slot1 "a",
        /// slot2 "b", slot3 "". Any items past the maximum are not written.
        /// </summary>
        private void writeRecentList(string group, List<string> recentList, ICommContext context)
        {
            IPreferencesComm applicationPreferences = (IPreferencesComm)this["Preferences"];
            int maxRecentItems = applicationPreferences.GetPreferenceAsInt(group, "Max Number Of Recent Items", context); ;
            for (int i = 0; i < maxRecentItems; i++)
            {
                string name = "";
                if (i < recentList.Count)
                {
                    name = recentList[i];
                }
                applicationPreferences.AddPreferenceStringValue(group, c_RecentFileItemPrefix + (i + 1), name, true, context);
            }
        }

        /// <summary>
        /// Starts from the base result. Only a package with IsModified or IsPostModified set is
        /// prompted or silently saved. Whenever retVal ends true, the package is detached and
        /// closed out.
        /// </summary>
        public override bool IsOkToClosePackage(IPackageComm package, bool notify, ICommContext context)
        {
            bool retVal = base.IsOkToClosePackage(package, notify, context);
            if (package.IsModified || package.IsPostModified)
            {
                bool cancel = false;
                if (notify)
                {
                    bool isOptionValid = false;
                    // Asks again until an answer is accepted. Save is accepted only when the
                    // package was written to its known location or the save dialog came back with
                    // a non-empty file name, so dismissing the save dialog shows the question
                    // again.
                    while (!isOptionValid)
                    {

                        IStandardFormView saveChangesDialog = GuiSpecManager.Instance.GetNewMessageDialog("Save changes to \"" + package.Name + "\" before closing?", "Confirm Close", StandardFormType.NoIcon, StandardFormSizeType.Small, StandardFormPositionType.ApplicationCentered, "");
                        saveChangesDialog.FormButtonType = StandardFormButtonType.Button1Button2Button3;
                        saveChangesDialog.ButtonLabels = "Save,Don't Save,Cancel";
                        saveChangesDialog.IsTopMost = true;
                        IContainerComm results = ((Comm.Gui.ViewSpecs.ApplicationViewSpec)this.AppSpec).OpenDialog(saveChangesDialog, context);
                        string answer = ((StringComm)results["DialogClosingResults"]).Value;
                        if (answer == "Save")
                        {
                            // A modifiable package with a last known location is recreated there
                            // without a dialog. Otherwise the common save dialog opens, prefilled
                            // with the package name.
                            if (package.CanModify)
                            {
                                if (!String.IsNullOrEmpty(package.LastKnownFileLocation))
                                {
                                    package.CreatePackage(package.LastKnownFileLocation, context);
                                    retVal = true;
                                    isOptionValid = true;
                                }
                                else if (Contains("Dialogs"))
                                {
                                    Comm.Gui.ViewSpecs.FileDialogViewSpec saveDialog;
                                    saveDialog = (Comm.Gui.ViewSpecs.FileDialogViewSpec)((IGuiSpecSystem)this["Dialogs"]).Root["CommonDialogs.SaveDialog"];
                                    saveDialog.FileName = package.Name;
                                    saveDialog.Activate(context, false);
                                    retVal = true; isOptionValid = !String.IsNullOrEmpty(saveDialog.FileName);
                                }
                            }
                            else
                            {
                                // A package that cannot be modified always goes through the save
                                // dialog, with no name prefilled and no check for "Dialogs".
                                Comm.Gui.ViewSpecs.FileDialogViewSpec saveDialog;
                                saveDialog = (Comm.Gui.ViewSpecs.FileDialogViewSpec)((IGuiSpecSystem)this["Dialogs"]).Root["CommonDialogs.SaveDialog"];
                                saveDialog.Activate(context, false);
                                retVal = true;
                                isOptionValid = !String.IsNullOrEmpty(saveDialog.FileName);
                            }

                        }
                        else if (answer == "Cancel")
                        {
                            // Cancel is the only answer that keeps the package open.
                            retVal = false;
                            isOptionValid = true;
                            cancel = true;
                        }
                        else
                        {
                            // Any other answer, including "Don't Save", closes the package without
                            // saving.
                            retVal = true;
                            isOptionValid = true;
                        }
                    }
                }
                else if (!cancel && !String.IsNullOrEmpty(package.LastKnownUserSetFileLocation))
                {
                    // Without notify, a modified package is saved silently. The user-set location
                    // is preferred over the last known one, and nothing is saved when both are
                    // empty. The power view is hidden before each save.
                    HidePowerViewIfVisible(context);
                    package.Save(package.LastKnownUserSetFileLocation);
                }
                else if (!cancel && !String.IsNullOrEmpty(package.LastKnownFileLocation))
                {
                    HidePowerViewIfVisible(context);
                    package.Save(package.LastKnownFileLocation);
                }
            }
            // For an unmodified or silently saved package, retVal is still the base result;
            // otherwise it is the dialog outcome.
            if (retVal)
            {
                HidePowerViewIfVisible(context);
                package.RemoveFromParent();
                package.CloseOut(context);
            }
            return retVal;
        }
        /// <summary>
        /// Shuts down the application. Preferences are stored and shutdown is announced before any
        /// subsystem is closed.
        /// </summary>
        public override void CloseOut(ICommContext context)
        {
            try
            {
                m_appSpec.StorePreferences(context);
                Dictionary<string, object> data = new Dictionary<string, object>();
                // The Application.Shutdown command is raised on the GUI system while it and the
                // other systems are still open.
                CommandEventArgs args = new CommandEventArgs("Application.Shutdown", CommUtilities.BuildTarget(this, "Application.Shutdown", this.Session.CurrentContext), m_appGuiSystem.CurrentContext, data, "", CommandMode.Targeted);
                m_appGuiSystem.RaiseEvent(this, args);
                // Detaches container_AddChild so this instance no longer handles AddChild from
                // here on.
                AddChild -= new AddChildHandler(container_AddChild);
                m_appSpec.PrepareForShutdown(context);

                // Counts running processes named after the entry assembly's file; two open copies
                // give 2. If the server is running and this is the only copy, the server is
                // stopped. If other copies exist, the method returns here and skips the subsystem
                // closes, the message system close and base.CloseOut. When the server is not
                // running, the count is unused.
                int numOfCoolSimIns = Process.GetProcessesByName(System.IO.Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location)).Length;
                if(IsServerRunning)
                {
                    if(numOfCoolSimIns == 1)
                    {
                        Commands.InitializeServerCommand.myServer.Stop();
                    }
                    else if(numOfCoolSimIns >1)
                    {
                        return;
                    }
                }                

                // Subsystems are closed in this order, and each one that is null is skipped.
                if (m_browserPanel != null) m_browserPanel.CloseSystem(context);
                if (m_menus != null) m_menus.CloseSystem(context);
                if (m_dialogs != null) m_dialogs.CloseSystem(context);
                if (m_generalCommands != null) m_generalCommands.CloseSystem(context);
                if (m_tasksSystem != null) m_tasksSystem.CloseSystem(context);
                if (m_reportSystem != null) m_reportSystem.CloseSystem(context);
                if (m_graphicsSystem != null) m_graphicsSystem.CloseSystem(context);
                if (m_appGuiSystem != null) m_appGuiSystem.CloseSystem(context);
                if (m_canvasSystem != null) m_canvasSystem.CloseSystem(context);
            }
            catch (Exception e)
            {
                // An exception from any step above is recorded in the "Messages" library when it
                // exists. Shutdown then continues with the message system and base close.
                if (Contains("Messages"))
                {
                    ((MessageLibrary)this["Messages"]).AddException(e, Session.CurrentContext);
                }
            }
            // Closed outside the try and after every other system, so it is still open to record
            // exceptions thrown above.
            if (m_messageSystem != null) m_messageSystem.CloseSystem(context);

            base.CloseOut(context);
        }

        public override string GetProductName()
        {

            // Read from the version resource of the assembly containing this code, not the entry
            // assembly.
            string vsNumeric = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).ProductName;
            return vsNumeric;
        }
        public override string GetProductVersion()
        {

            // Comes from the same version resource as GetProductName.
            string vsNumeric = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).ProductVersion;
            return vsNumeric;
        }

        /// <summary>
        /// If COOLSIM_RESOURCE_DIR is set and holds a file with this name, that file is returned in
        /// place of the base resource. File.Open with FileMode.Open opens it for read and write,
        /// and the caller owns the stream and must dispose it.
        /// </summary>
        public override Stream GetResource(string name)
        {
            if (!String.IsNullOrEmpty(Environment.GetEnvironmentVariable("COOLSIM_RESOURCE_DIR")))
            {
                string path = Environment.GetEnvironmentVariable("COOLSIM_RESOURCE_DIR") + System.IO.Path.DirectorySeparatorChar + name;
                if (File.Exists(path))
                {
                    return File.Open(path, FileMode.Open);
                }
            }
            return base.GetResource(name);
        }

        /// <summary>
        /// Resolves the working directory in order: the cached value if it still exists, then the
        /// base result, and, if that is empty, the registry, then a folder under the user's
        /// Documents.
        /// </summary>
        public override string GetWorkingDirectory(Comm.Context.ICommContext context)
        {
            string workingDir = m_workingDirectory;
            if (!System.IO.Directory.Exists(workingDir))
            {
                workingDir = base.GetWorkingDirectory(context);
            }
            if (String.IsNullOrEmpty(workingDir))
            {
                string companyName = GetCompanyName();
                string productName = GetProductName();
                // Looks under SOFTWARE\company\product in the current user's hive first, then the
                // local machine's, and reads the WorkingDir value.
                Microsoft.Win32.RegistryKey localKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"SOFTWARE\" + companyName + @"\" + productName, false);
                if (localKey == null)
                {
                    localKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\" + companyName + @"\" + productName, false);
                }
                if (localKey != null)
                {
                    workingDir = Convert.ToString(localKey.GetValue("WorkingDir"));
                    localKey.Close();
                }
                if (String.IsNullOrEmpty(workingDir))
                {
                    // Falls back to the Personal folder plus the product name; the directory is
                    // created if it is missing.
                    workingDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + System.IO.Path.DirectorySeparatorChar + productName;
                }
                if (!System.IO.Directory.Exists(workingDir))
                {
                    System.IO.Directory.CreateDirectory(workingDir);
                }

            }
            // A non-empty base result that does not exist is returned as is but not cached. The
            // environment variable always receives m_workingDirectory, which then still holds the
            // earlier value.
            if (System.IO.Directory.Exists(workingDir))
            {
                m_workingDirectory = workingDir;
            }
            Environment.SetEnvironmentVariable("COOLSIM_RUNNING_WORKING_DIR", m_workingDirectory);
            return workingDir;
        }

        /// <summary>
        /// Each setter writes its key with the true flag, and each pairs with the Is getter below
        /// that reads the same group and key.
        /// </summary>
        public override void SetIsRunningInDebugMode(bool debug, Comm.Context.ICommContext context)
        {
            ((IPreferencesComm)this["Preferences"]).AddPreferenceBooleanValue("Debug", "Debug Mode", debug, true, context);
        }
        public override void SetIsRunningInAdminMode(bool admin, Comm.Context.ICommContext context)
        {
           ((IPreferencesComm)this["Preferences"]).AddPreferenceBooleanValue("Advanced/Session", "Admin", admin, true, context);
        }

        /// <summary>
        /// Writes the key that IsRunningInBetaMode reads, which InitializePreferences consults when
        /// deciding whether to add the beta-only entries.
        /// </summary>
        public override void SetIsRunningInBetaMode(bool beta, Comm.Context.ICommContext context)
        {
            ((IPreferencesComm)this["Preferences"]).AddPreferenceBooleanValue("Advanced/Beta", "Beta Mode", beta, true, context);
        }

        /// <summary>
        /// Alpha Mode is written here but not registered in InitializePreferences.
        /// </summary>
        public override void SetIsRunningInAlphaMode(bool alpha, Comm.Context.ICommContext context)
        {
            ((IPreferencesComm)this["Preferences"]).AddPreferenceBooleanValue("Advanced/Beta", "Alpha Mode", alpha, true, context);
        }
        /// <summary>
        /// Reads the stored Beta Mode flag.
        /// </summary>
        public override bool IsRunningInBetaMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);
        }

        /// <summary>
        /// The key is registered only in beta mode.
        /// </summary>
        public override bool IsTurningOnCVF( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Advanced/3D File Format", "Turn on CVF", context);
        }

        public override bool IsRunningInAlphaMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Alpha Mode", context);
        }

        public override bool IsRunningInAdminMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Advanced/Session", "Admin", context);
        }

        /// <summary>
        /// Debug Mode can also be set through SetIsRunningInDebugMode; its default is false.
        /// </summary>
        public override bool IsRunningInDebugMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Debug", "Debug Mode", context);
        }

        public override bool IsRunningDebugGUIMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Debug", "GUI Debug Mode", context);
        }

        public override bool IsRunningDebugGUILayoutMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Debug", "GUI Layout Debug Mode", context);
        }

        public override bool IsRunningDebugGraphicsMode( Comm.Context.ICommContext context)
        {
            return ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("Debug", "Graphics Debug Mode", context);
        }

        /// <summary>
        /// Creates a CoolSimPackage, registers it with the base AddPackage overload, and returns
        /// the same instance. The context is not used.
        /// </summary>
        public override IPackageComm AddPackage(ICommContext context)
        {
            IPackageComm package = new CoolSimPackage();
            base.AddPackage(package);
            return package;
        }

        /// <summary>
        /// Invokes each script in list order with the same context. An exception from one script
        /// stops the rest and propagates to the caller.
        /// </summary>
        protected void runScripts(List<Action<ICommContext>> scripts, ICommContext context)
        {
            foreach (Action<ICommContext> script in scripts)
            {
                script.Invoke(context);
            }
        }
    }
}
