/*
 * Builds the application's whole rule tree in one pass and hands it to the current application
 * taken from the context. A RuleSpecSystem root gets one "Main" container, and Main gets nine
 * branches: preferences, localization, per-type action trees, per-type editor stages, the library
 * and search views, and the RSF generators. Each branch ends in an ActionRunRule, and each such
 * rule holds exactly one ScriptComm that names a script and one of three engines: GUI, Common or
 * RSF. The method keeps no state between calls and builds fresh objects each time. It returns the
 * same root it attached.
 */
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Root namespace for CoolSim.
/// </summary>
namespace Welvoro.CoolSim
{
    /// <summary>
    /// Class <see cref="CoolSimApplication"/> defines the CoolSim application class for this Welvoro application framework.
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Containers.MainApplicationComm" />
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {
        /// <summary>
        /// Creates the rules system and adds it to the current application.
        /// </summary>
        /// <param name="context">Current Comm Context.</param>
        /// <returns>IRuleSpecSystem.</returns>
        public virtual IRuleSpecSystem CreateRulesSystem(ICommContext context)
        {
            // The application is read from the context once, at the start, and is used only at the
            // end to take ownership of the finished tree. If the context has no current
            // application, this method fails only at that final Add call, after the whole tree has
            // been built.
            IApplicationComm application = context.CurrentApplication;
            // Root of the rule tree. Everything below hangs off the single "Main" container, so
            // lookups by path start at "Rules/Main". Adding a second top-level container here
            // would create a separate branch that paths written against "Main" do not reach.
            IRuleSpecSystem rules = new RuleSpecSystem
            {

                Name = "Rules"
            };
            // Second level of the tree. Nine containers are added to it directly in this method:
            // Preferences, Localization, ActionTrees, Editors, LibraryBrowser, Overview,
            // MainSearch, LibraryReference and RSF. Every other container is reached through one
            // of these.
            RulesContainer mainRules = new RulesContainer
            {

                Name = "Main"
            };
            // Main is attached to the root before it has any children. The nine mainRules.Add
            // calls are spread through the method, so Main's children are added in the order
            // listed above, with the Editors and ActionTrees contents filled in between.
            rules.Add(mainRules);
            // The preferences branch binds to the first entry under Dialogs ("[0]") and then
            // follows CommonDialogs/PreferenceDialog. "$(CurrentApplication)" is a placeholder
            // that is resolved when the path is used, not when it is built here. If the dialog is
            // moved, or another entry is put ahead of it in Dialogs, the path points at the wrong
            // object. The view is exposed to scripts under the variable name "OriginatingActor",
            // so the PreferencesRefresh and PreferencesRebuild scripts must use that name.
            RulesContainer preferencesRules = new RulesContainer
            {

                Name = "Preferences"
                , ViewSpecPath = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/PreferenceDialog"
                , ViewSpecVariableName = "OriginatingActor"
                , RuleKeys = "PreferenceDialog"
            };
            // Preferences is Main's first child. It is the only container in the method that sets
            // ViewSpecVariableName. The refresh and reset containers below are added to
            // Preferences, not to Main, so they sit one level deeper than the other top-level
            // branches.
            mainRules.Add(preferencesRules);
            // This container has no RuleKeys of its own. It sits under the "Preferences"
            // container, which carries the "PreferenceDialog" key, and only its ActionRestriction
            // narrows it to the post-refresh step.
            RulesContainer preferenceDialogRefreshRules = new RulesContainer
            {

                Name = "PreferenceDialogRefresh"
                , ActionRestriction = "PostRefreshValues"
            };
            // The refresh container nests as Main, Preferences, PreferenceDialogRefresh. It uses
            // the same PostRefreshValues restriction as the editor refresh containers under
            // Editors, but it lives in a different branch.
            preferencesRules.Add(preferenceDialogRefreshRules);
            // The rule's name repeats the container's ActionRestriction, PostRefreshValues. Every
            // container in this method that sets ActionRestriction holds a rule of the same name.
            ActionRunRule postRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            // Each ActionRunRule in this method is added to exactly one container and receives
            // exactly one ScriptComm, so rules and scripts pair one to one throughout.
            preferenceDialogRefreshRules.Add(postRefreshValues);
            // PreferencesRefresh is held as a plain string name, so the GUI engine has to offer an
            // entry under exactly this spelling. A typo here is not caught when the tree is built.
            ScriptComm preferencesRefresh = new ScriptComm
            {

                Name = "PreferencesRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // The refresh chain is complete: Preferences, then PreferenceDialogRefresh, then the
            // PostRefreshValues rule, then the PreferencesRefresh script.
            postRefreshValues.Add(preferencesRefresh);
            // Unlike its sibling refresh container, the reset container repeats the
            // "PreferenceDialog" key itself. Keep the two in step if the key is renamed, because
            // the key is written twice in this branch.
            RulesContainer preferenceDialogResetRules = new RulesContainer
            {

                Name = "PreferenceDialogReset"
                , ActionRestriction = "Reset"
                , RuleKeys = "PreferenceDialog"
            };
            // The reset container is Preferences' second child. The two siblings differ in their
            // restriction, PostRefreshValues against Reset, and in the RuleKeys that only the
            // reset container sets.
            preferencesRules.Add(preferenceDialogResetRules);
            // Named Reset to pair with the container's ActionRestriction above, keeping the
            // rule-name and restriction pairing used everywhere else in the method.
            ActionRunRule reset = new ActionRunRule
            {

                Name = "Reset"
            };
            preferenceDialogResetRules.Add(reset);
            // Reset runs a rebuild script rather than the refresh script. Reset and refresh are
            // separate entry points, so a change to one script does not reach the other.
            ScriptComm preferencesRebuild = new ScriptComm
            {

                Name = "PreferencesRebuild"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // Last object of the Preferences branch. From here on, each new container is attached
            // to Main or to one of the grouping containers created below.
            reset.Add(preferencesRebuild);
            // Localization is a grouping container. It sets only a Name, with no keys, restriction
            // or view path, and its one child is Languages.
            RulesContainer localizationRules = new RulesContainer
            {

                Name = "Localization"
            };
            mainRules.Add(localizationRules);
            // Languages also sets nothing but its name. Neither it nor Localization sets an
            // ActionRestriction, so InitializeLanguage is a rule with no restriction string to
            // pair with.
            RulesContainer languagesRules = new RulesContainer
            {

                Name = "Languages"
            };
            localizationRules.Add(languagesRules);
            // The rule name InitializeLanguage appears only here in the method. It is the single
            // rule in the localization branch.
            ActionRunRule initializeLanguage = new ActionRunRule
            {

                Name = "InitializeLanguage"
            };
            languagesRules.Add(initializeLanguage);
            // This is the only script bound to the "Common" engine. Language initialisation
            // therefore does not use the "GUI" engine that every editor and action-tree script in
            // this method relies on.
            ScriptComm language = new ScriptComm
            {

                Name = "Language"
                , ScriptEngineName = "Common"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // The localization branch is complete: Main, Localization, Languages,
            // InitializeLanguage, then the Language script on the Common engine.
            initializeLanguage.Add(language);
            // ActionTrees groups one container per object type, each with the restriction
            // FinishedRun. It is empty when created. Its first child is Room, a few lines below,
            // and its last two come from the Chiller and Pump loop near the end, seventeen in all.
            RulesContainer actionTreesRules = new RulesContainer
            {

                Name = "ActionTrees"
            };
            // ActionTrees becomes Main's third child. It sets no ViewSpecPath, unlike its sibling
            // Editors.
            mainRules.Add(actionTreesRules);
            // Every editor container below is a direct child of "Editors" and inherits this view
            // path: the "Editor" object under the first Editor entry ("[0]"). Each editor stage is
            // a separate sibling container named "<Object> <Stage>", and the stage is selected by
            // ActionRestriction. The stages are not nested inside a per-object container. The name
            // suffix carries no behaviour; the restriction string does.
            RulesContainer editorsRules = new RulesContainer
            {

                Name = "Editors"
                , ViewSpecPath = "$(CurrentApplication)/Editor/[0]/Editor"
            };
            // Editors becomes Main's fourth child. Fifty-seven containers are added to it below:
            // four stage containers for each of thirteen object types, plus five for Block.
            mainRules.Add(editorsRules);
            // The Room action tree is the only action-tree container that sets RuleKeys (here
            // "Room"). The other action trees are selected only by the "FinishedRun" restriction
            // together with the ForObjectType on their rule.
            RulesContainer roomActionTreeRules = new RulesContainer
            {

                Name = "Room Action Tree"
                , ActionRestriction = "FinishedRun"
                , RuleKeys = "Room"
            };
            // Room Action Tree is the first of the seventeen ActionTrees children. Room has no
            // editor stages under Editors in this method.
            actionTreesRules.Add(roomActionTreeRules);
            // ForObjectType is a fully qualified type name held as a string. Renaming or moving
            // the Room type does not update this string and gives no compile error.
            ActionRunRule finishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Room"
            };
            // The rule carries both the FinishedRun name and the type string. The container above
            // carries the restriction and the Room key.
            roomActionTreeRules.Add(finishedRun);
            // The script name follows the container's word plus ActionTree. For Rack, Block,
            // Group, Multi Selection and Duct that word differs from the type given in
            // ForObjectType, and Chiller and Pump use the fixed name PlantActionTree.
            ScriptComm roomActionTree = new ScriptComm
            {

                Name = "RoomActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // The Room branch is complete: ActionTrees, Room Action Tree, FinishedRun,
            // RoomActionTree.
            finishedRun.Add(roomActionTree);
            // An object-type editor is made of up to four containers that share the Editors view
            // path: BuildSpec creates the editor, PostRefreshValues fills it, ApplyValues writes
            // values back, and ValidateValues checks them. Their scripts follow the naming
            // "<Object>Editor", "<Object>EditorRefresh", "<Object>EditorApply" and
            // "<Object>EditorValidate", and the GUI script engine must expose entries under
            // exactly these names.
            RulesContainer cracRules = new RulesContainer
            {

                Name = "Crac"
                , ActionRestriction = "BuildSpec"
            };
            // Crac's BuildSpec container is named just Crac, with no stage suffix. Every editor's
            // BuildSpec container in this method uses the bare type word, while its other stages
            // add a space and the stage word.
            editorsRules.Add(cracRules);
            // The ActionRunRule name must match the container's ActionRestriction, "BuildSpec"
            // here. Every editor section repeats this pairing.
            ActionRunRule buildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            // The container holds one rule, and that rule holds the CracEditor script created
            // next.
            cracRules.Add(buildSpec);
            // ExecuteImmediately and UseScriptEntry are set the same way on every script in this
            // method. Changing them on one script makes that script behave differently from all
            // its siblings.
            ScriptComm cracEditor = new ScriptComm
            {

                Name = "CracEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // Crac's first stage is complete: Editors, Crac, BuildSpec, CracEditor.
            buildSpec.Add(cracEditor);
            // The name suffix RefreshValues and the restriction PostRefreshValues differ by the
            // word Post. Every editor refresh container in this method has this gap, so a text
            // search for one string does not find the other.
            RulesContainer cracRefreshValuesRules = new RulesContainer
            {

                Name = "Crac RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            // Crac's refresh container is the second Crac entry in Editors. All four Crac stages
            // are added one after another before the Crac Action Tree goes to ActionTrees.
            editorsRules.Add(cracRefreshValuesRules);
            // The rule name PostRefreshValues is used under Preferences, under each editor refresh
            // container, and under LibraryBrowser and LibraryReference.
            ActionRunRule cracPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            cracRefreshValuesRules.Add(cracPostRefreshValues);
            // The refresh script is named CracEditor plus Refresh, following the suffix scheme:
            // none, Refresh, Apply, Validate.
            ScriptComm cracEditorRefresh = new ScriptComm
            {

                Name = "CracEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cracPostRefreshValues.Add(cracEditorRefresh);
            // Crac's third stage. Here the container suffix and the restriction are the same word,
            // ApplyValues, unlike the refresh stage.
            RulesContainer cracApplyValuesRules = new RulesContainer
            {

                Name = "Crac ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(cracApplyValuesRules);
            // Named ApplyValues to pair with the restriction on the container just added.
            ActionRunRule cracApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            cracApplyValuesRules.Add(cracApplyValues);
            ScriptComm cracEditorApply = new ScriptComm
            {

                Name = "CracEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // Crac's apply chain is complete: Editors, Crac ApplyValues, ApplyValues,
            // CracEditorApply.
            cracApplyValues.Add(cracEditorApply);
            // Crac's fourth and last editor stage. As with ApplyValues, the container suffix and
            // the restriction are the same word.
            RulesContainer cracValidateValuesRules = new RulesContainer
            {

                Name = "Crac ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(cracValidateValuesRules);
            ActionRunRule cracValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            cracValidateValuesRules.Add(cracValidateValues);
            ScriptComm cracEditorValidate = new ScriptComm
            {

                Name = "CracEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // All four Crac stages now exist under Editors. The Crac action tree that follows goes
            // under ActionTrees instead.
            cracValidateValues.Add(cracEditorValidate);
            // The action-tree containers for each object type live under "ActionTrees", not under
            // "Editors", so they do not inherit the Editors view path.
            RulesContainer cracActionTreeRules = new RulesContainer
            {

                Name = "Crac Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            // Crac Action Tree is ActionTrees' second child, after Room. It sets no RuleKeys, so
            // it differs from the other non-Room action trees only in its name and in the type
            // string on its rule.
            actionTreesRules.Add(cracActionTreeRules);
            // This rule is the only place in the Crac section that names a type. None of the four
            // editor containers above carries a type string.
            ActionRunRule cracFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Crac"
            };
            cracActionTreeRules.Add(cracFinishedRun);
            ScriptComm cracActionTree = new ScriptComm
            {

                Name = "CracActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // Crac now has five containers: four under Editors and one under ActionTrees. Each
            // editor type that also has an action tree follows this layout, except for Block's
            // extra stage.
            cracFinishedRun.Add(cracActionTree);
            // The Rack section repeats the Crac layout property for property, with Rack in place
            // of Crac in each container and script name.
            RulesContainer rackRules = new RulesContainer
            {

                Name = "Rack"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(rackRules);
            ActionRunRule rackBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            rackRules.Add(rackBuildSpec);
            // RackEditor must exist in the GUI engine. The four Rack editor scripts share the
            // prefix RackEditor and differ only in their suffix.
            ScriptComm rackEditor = new ScriptComm
            {

                Name = "RackEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            rackBuildSpec.Add(rackEditor);
            // Rack's refresh stage uses the same PostRefreshValues restriction as Crac's. The two
            // containers differ only in their name.
            RulesContainer rackRefreshValuesRules = new RulesContainer
            {

                Name = "Rack RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(rackRefreshValuesRules);
            ActionRunRule rackPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            rackRefreshValuesRules.Add(rackPostRefreshValues);
            ScriptComm rackEditorRefresh = new ScriptComm
            {

                Name = "RackEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            rackPostRefreshValues.Add(rackEditorRefresh);
            // Rack's apply stage. Its restriction string is shared by every ApplyValues container
            // under Editors, fourteen in all.
            RulesContainer rackApplyValuesRules = new RulesContainer
            {

                Name = "Rack ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(rackApplyValuesRules);
            ActionRunRule rackApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            rackApplyValuesRules.Add(rackApplyValues);
            ScriptComm rackEditorApply = new ScriptComm
            {

                Name = "RackEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            rackApplyValues.Add(rackEditorApply);
            // Rack's validate stage. Fourteen containers under Editors carry the ValidateValues
            // restriction, one for each editor type in the method.
            RulesContainer rackValidateValuesRules = new RulesContainer
            {

                Name = "Rack ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(rackValidateValuesRules);
            ActionRunRule rackValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            rackValidateValuesRules.Add(rackValidateValues);
            ScriptComm rackEditorValidate = new ScriptComm
            {

                Name = "RackEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            rackValidateValues.Add(rackEditorValidate);
            // Rack Action Tree is added as ActionTrees' third child, after Room and Crac.
            RulesContainer rackActionTreeRules = new RulesContainer
            {

                Name = "Rack Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(rackActionTreeRules);
            // The Rack editor scripts are named for racks, but the rack action tree is bound to
            // the RackRow type. A rack object that is not a RackRow does not match this rule.
            ActionRunRule rackFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.RackRow"
            };
            rackActionTreeRules.Add(rackFinishedRun);
            ScriptComm rackActionTree = new ScriptComm
            {

                Name = "RackActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // The Rack section is complete. Every Rack container and script name starts with Rack,
            // and only the type string names RackRow.
            rackFinishedRun.Add(rackActionTree);
            // Block starts the one editor section with five stages. Its first four stages follow
            // the Crac pattern exactly.
            RulesContainer blockRules = new RulesContainer
            {

                Name = "Block"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(blockRules);
            ActionRunRule blockBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            blockRules.Add(blockBuildSpec);
            // The Block scripts list ScriptEngineName last in their initializers. Object
            // initializers assign in textual order, and each script still ends up with GUI, true
            // and true like the others.
            ScriptComm blockEditor = new ScriptComm
            {

                Name = "BlockEditor"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            blockBuildSpec.Add(blockEditor);
            RulesContainer blockRefreshValuesRules = new RulesContainer
            {

                Name = "Block RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(blockRefreshValuesRules);
            ActionRunRule blockPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            blockRefreshValuesRules.Add(blockPostRefreshValues);
            // Same initializer order as BlockEditor, with the values every GUI script in the
            // method uses.
            ScriptComm blockEditorRefresh = new ScriptComm
            {

                Name = "BlockEditorRefresh"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            blockPostRefreshValues.Add(blockEditorRefresh);
            RulesContainer blockApplyValuesRules = new RulesContainer
            {

                Name = "Block ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(blockApplyValuesRules);
            ActionRunRule blockApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            blockApplyValuesRules.Add(blockApplyValues);
            ScriptComm blockEditorApply = new ScriptComm
            {

                Name = "BlockEditorApply"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            blockApplyValues.Add(blockEditorApply);
            // Block's ValidateValues stage. The BeforeCommit container added next comes after it
            // in Editors.
            RulesContainer blockValidateValuesRules = new RulesContainer
            {

                Name = "Block ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(blockValidateValuesRules);
            ActionRunRule blockValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            blockValidateValuesRules.Add(blockValidateValues);
            ScriptComm blockEditorValidate = new ScriptComm
            {

                Name = "BlockEditorValidate"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            blockValidateValues.Add(blockEditorValidate);
            // Block is the only editor in this method with a "BeforeCommit" stage. Its script,
            // BlockEditorBeforeCommit, must exist in the GUI engine alongside the four usual Block
            // editor scripts.
            RulesContainer blockBeforeCommitRules = new RulesContainer
            {

                Name = "Block BeforeCommit"
                , ActionRestriction = "BeforeCommit"
            };
            // With this Add, Block has five sibling containers in Editors, more than any other
            // type.
            editorsRules.Add(blockBeforeCommitRules);
            // Named BeforeCommit to pair with the restriction. No other rule in the method has
            // this name.
            ActionRunRule blockBeforeCommit = new ActionRunRule
            {

                Name = "BeforeCommit"
            };
            blockBeforeCommitRules.Add(blockBeforeCommit);
            ScriptComm blockEditorBeforeCommit = new ScriptComm
            {

                Name = "BlockEditorBeforeCommit"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            // Block's fifth stage is complete: Editors, Block BeforeCommit, BeforeCommit,
            // BlockEditorBeforeCommit.
            blockBeforeCommit.Add(blockEditorBeforeCommit);
            // Block Action Tree is added as ActionTrees' fourth child.
            RulesContainer blockActionTreeRules = new RulesContainer
            {

                Name = "Block Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(blockActionTreeRules);
            // The Block action tree binds to an interface name, IBlock, rather than a concrete
            // class. It therefore applies to every type the rule system treats as an IBlock.
            ActionRunRule blockFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.IBlock"
            };
            blockActionTreeRules.Add(blockFinishedRun);
            // The script name follows the container word Block, while the rule above names the
            // interface IBlock.
            ScriptComm blockActionTree = new ScriptComm
            {

                Name = "BlockActionTree"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            blockFinishedRun.Add(blockActionTree);
            // The TileRow editor follows the same four-stage pattern of BuildSpec,
            // PostRefreshValues, ApplyValues and ValidateValues. Its action tree binds to the
            // TileRow type.
            RulesContainer tileRowRules = new RulesContainer
            {

                Name = "TileRow"
                , ActionRestriction = "BuildSpec"
            };
            // TileRow's BuildSpec container. Like the others, its name is the bare type word.
            editorsRules.Add(tileRowRules);
            ActionRunRule tileRowBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            tileRowRules.Add(tileRowBuildSpec);
            ScriptComm tileRowEditor = new ScriptComm
            {

                Name = "TileRowEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            tileRowBuildSpec.Add(tileRowEditor);
            RulesContainer tileRowRefreshValuesRules = new RulesContainer
            {

                Name = "TileRow RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(tileRowRefreshValuesRules);
            ActionRunRule tileRowPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            tileRowRefreshValuesRules.Add(tileRowPostRefreshValues);
            ScriptComm tileRowEditorRefresh = new ScriptComm
            {

                Name = "TileRowEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            tileRowPostRefreshValues.Add(tileRowEditorRefresh);
            RulesContainer tileRowApplyValuesRules = new RulesContainer
            {

                Name = "TileRow ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(tileRowApplyValuesRules);
            ActionRunRule tileRowApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            tileRowApplyValuesRules.Add(tileRowApplyValues);
            ScriptComm tileRowEditorApply = new ScriptComm
            {

                Name = "TileRowEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            tileRowApplyValues.Add(tileRowEditorApply);
            RulesContainer tileRowValidateValuesRules = new RulesContainer
            {

                Name = "TileRow ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(tileRowValidateValuesRules);
            ActionRunRule tileRowValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            tileRowValidateValuesRules.Add(tileRowValidateValues);
            ScriptComm tileRowEditorValidate = new ScriptComm
            {

                Name = "TileRowEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            tileRowValidateValues.Add(tileRowEditorValidate);
            // TileRow Action Tree is added as ActionTrees' fifth child.
            RulesContainer tileRowActionTreeRules = new RulesContainer
            {

                Name = "TileRow Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(tileRowActionTreeRules);
            // Here the type string ends in the same word as the editor containers, TileRow, unlike
            // the Rack and Block sections.
            ActionRunRule tileRowFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.TileRow"
            };
            tileRowActionTreeRules.Add(tileRowFinishedRun);
            ScriptComm tileRowActionTree = new ScriptComm
            {

                Name = "TileRowActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            tileRowFinishedRun.Add(tileRowActionTree);
            // The Cutout editor uses the four standard stages. Its action tree is bound to the
            // Cutout type.
            RulesContainer cutoutRules = new RulesContainer
            {

                Name = "Cutout"
                , ActionRestriction = "BuildSpec"
            };
            // Cutout keeps the four restriction strings BuildSpec, PostRefreshValues, ApplyValues
            // and ValidateValues. Its container names follow the Crac scheme.
            editorsRules.Add(cutoutRules);
            ActionRunRule cutoutBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            cutoutRules.Add(cutoutBuildSpec);
            ScriptComm cutoutEditor = new ScriptComm
            {

                Name = "CutoutEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cutoutBuildSpec.Add(cutoutEditor);
            RulesContainer cutoutRefreshValuesRules = new RulesContainer
            {

                Name = "Cutout RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(cutoutRefreshValuesRules);
            ActionRunRule cutoutPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            cutoutRefreshValuesRules.Add(cutoutPostRefreshValues);
            ScriptComm cutoutEditorRefresh = new ScriptComm
            {

                Name = "CutoutEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cutoutPostRefreshValues.Add(cutoutEditorRefresh);
            RulesContainer cutoutApplyValuesRules = new RulesContainer
            {

                Name = "Cutout ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(cutoutApplyValuesRules);
            ActionRunRule cutoutApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            cutoutApplyValuesRules.Add(cutoutApplyValues);
            ScriptComm cutoutEditorApply = new ScriptComm
            {

                Name = "CutoutEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cutoutApplyValues.Add(cutoutEditorApply);
            RulesContainer cutoutValidateValuesRules = new RulesContainer
            {

                Name = "Cutout ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(cutoutValidateValuesRules);
            ActionRunRule cutoutValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            cutoutValidateValuesRules.Add(cutoutValidateValues);
            ScriptComm cutoutEditorValidate = new ScriptComm
            {

                Name = "CutoutEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cutoutValidateValues.Add(cutoutEditorValidate);
            // Cutout Action Tree is added as ActionTrees' sixth child.
            RulesContainer cutoutActionTreeRules = new RulesContainer
            {

                Name = "Cutout Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(cutoutActionTreeRules);
            ActionRunRule cutoutFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Cutout"
            };
            cutoutActionTreeRules.Add(cutoutFinishedRun);
            ScriptComm cutoutActionTree = new ScriptComm
            {

                Name = "CutoutActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cutoutFinishedRun.Add(cutoutActionTree);
            // Diffuser has an action tree but no editor containers in this method.
            RulesContainer diffuserActionTreeRules = new RulesContainer
            {

                Name = "Diffuser Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            // Diffuser Action Tree is ActionTrees' seventh child. Room, Diffuser, Group, Multi
            // Selection, Duct, Sensor, Chiller and Pump are the eight action trees here that have
            // no matching editor containers.
            actionTreesRules.Add(diffuserActionTreeRules);
            ActionRunRule diffuserFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Diffuser"
            };
            diffuserActionTreeRules.Add(diffuserFinishedRun);
            ScriptComm diffuserActionTree = new ScriptComm
            {

                Name = "DiffuserActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            diffuserFinishedRun.Add(diffuserActionTree);
            // The Grill editor and its action tree follow the standard pattern. The action tree is
            // bound to the Grill type.
            RulesContainer grillRules = new RulesContainer
            {

                Name = "Grill"
                , ActionRestriction = "BuildSpec"
            };
            // Grill's BuildSpec container. As in each editor section, its rule and script are
            // created and attached right after it.
            editorsRules.Add(grillRules);
            ActionRunRule grillBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            grillRules.Add(grillBuildSpec);
            ScriptComm grillEditor = new ScriptComm
            {

                Name = "GrillEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            grillBuildSpec.Add(grillEditor);
            RulesContainer grillRefreshValuesRules = new RulesContainer
            {

                Name = "Grill RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(grillRefreshValuesRules);
            ActionRunRule grillPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            grillRefreshValuesRules.Add(grillPostRefreshValues);
            ScriptComm grillEditorRefresh = new ScriptComm
            {

                Name = "GrillEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            grillPostRefreshValues.Add(grillEditorRefresh);
            RulesContainer grillApplyValuesRules = new RulesContainer
            {

                Name = "Grill ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(grillApplyValuesRules);
            ActionRunRule grillApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            grillApplyValuesRules.Add(grillApplyValues);
            ScriptComm grillEditorApply = new ScriptComm
            {

                Name = "GrillEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            grillApplyValues.Add(grillEditorApply);
            RulesContainer grillValidateValuesRules = new RulesContainer
            {

                Name = "Grill ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(grillValidateValuesRules);
            ActionRunRule grillValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            grillValidateValuesRules.Add(grillValidateValues);
            ScriptComm grillEditorValidate = new ScriptComm
            {

                Name = "GrillEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            grillValidateValues.Add(grillEditorValidate);
            // Grill Action Tree is added as ActionTrees' eighth child.
            RulesContainer grillActionTreeRules = new RulesContainer
            {

                Name = "Grill Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(grillActionTreeRules);
            ActionRunRule grillFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Grill"
            };
            grillActionTreeRules.Add(grillFinishedRun);
            ScriptComm grillActionTree = new ScriptComm
            {

                Name = "GrillActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            grillFinishedRun.Add(grillActionTree);
            // The Baffle editor and its action tree follow the standard pattern. The action tree
            // is bound to the Baffle type.
            RulesContainer baffleRules = new RulesContainer
            {

                Name = "Baffle"
                , ActionRestriction = "BuildSpec"
            };
            // Baffle repeats the four-stage editor layout, with Baffle as the prefix of every
            // container and script name.
            editorsRules.Add(baffleRules);
            ActionRunRule baffleBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            baffleRules.Add(baffleBuildSpec);
            ScriptComm baffleEditor = new ScriptComm
            {

                Name = "BaffleEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            baffleBuildSpec.Add(baffleEditor);
            RulesContainer baffleRefreshValuesRules = new RulesContainer
            {

                Name = "Baffle RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(baffleRefreshValuesRules);
            ActionRunRule bafflePostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            baffleRefreshValuesRules.Add(bafflePostRefreshValues);
            ScriptComm baffleEditorRefresh = new ScriptComm
            {

                Name = "BaffleEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            bafflePostRefreshValues.Add(baffleEditorRefresh);
            RulesContainer baffleApplyValuesRules = new RulesContainer
            {

                Name = "Baffle ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(baffleApplyValuesRules);
            ActionRunRule baffleApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            baffleApplyValuesRules.Add(baffleApplyValues);
            ScriptComm baffleEditorApply = new ScriptComm
            {

                Name = "BaffleEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            baffleApplyValues.Add(baffleEditorApply);
            RulesContainer baffleValidateValuesRules = new RulesContainer
            {

                Name = "Baffle ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(baffleValidateValuesRules);
            ActionRunRule baffleValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            baffleValidateValuesRules.Add(baffleValidateValues);
            ScriptComm baffleEditorValidate = new ScriptComm
            {

                Name = "BaffleEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            baffleValidateValues.Add(baffleEditorValidate);
            // Baffle Action Tree is added as ActionTrees' ninth child.
            RulesContainer baffleActionTreeRules = new RulesContainer
            {

                Name = "Baffle Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(baffleActionTreeRules);
            ActionRunRule baffleFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Baffle"
            };
            baffleActionTreeRules.Add(baffleFinishedRun);
            ScriptComm baffleActionTree = new ScriptComm
            {

                Name = "BaffleActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            baffleFinishedRun.Add(baffleActionTree);
            // The PDU section uses the object-type name "PDU" in its container names, its script
            // names and ForObjectType.
            RulesContainer pdu1Rules = new RulesContainer
            {

                Name = "PDU"
                , ActionRestriction = "BuildSpec"
            };
            // The locals in this section carry a 1 after pdu, but the strings set on them say PDU
            // with no number, and only those strings go into the tree.
            editorsRules.Add(pdu1Rules);
            ActionRunRule pdu1BuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            pdu1Rules.Add(pdu1BuildSpec);
            ScriptComm pdu1Editor = new ScriptComm
            {

                Name = "PDUEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            pdu1BuildSpec.Add(pdu1Editor);
            RulesContainer pdu1RefreshValuesRules = new RulesContainer
            {

                Name = "PDU RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(pdu1RefreshValuesRules);
            ActionRunRule pdu1PostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            pdu1RefreshValuesRules.Add(pdu1PostRefreshValues);
            ScriptComm pdu1EditorRefresh = new ScriptComm
            {

                Name = "PDUEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            pdu1PostRefreshValues.Add(pdu1EditorRefresh);
            RulesContainer pdu1ApplyValuesRules = new RulesContainer
            {

                Name = "PDU ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(pdu1ApplyValuesRules);
            ActionRunRule pdu1ApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            pdu1ApplyValuesRules.Add(pdu1ApplyValues);
            ScriptComm pdu1EditorApply = new ScriptComm
            {

                Name = "PDUEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            pdu1ApplyValues.Add(pdu1EditorApply);
            RulesContainer pdu1ValidateValuesRules = new RulesContainer
            {

                Name = "PDU ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(pdu1ValidateValuesRules);
            ActionRunRule pdu1ValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            pdu1ValidateValuesRules.Add(pdu1ValidateValues);
            ScriptComm pdu1EditorValidate = new ScriptComm
            {

                Name = "PDUEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            pdu1ValidateValues.Add(pdu1EditorValidate);
            // PDU Action Tree is added as ActionTrees' tenth child.
            RulesContainer pdu1ActionTreeRules = new RulesContainer
            {

                Name = "PDU Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(pdu1ActionTreeRules);
            ActionRunRule pdu1FinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.PDU"
            };
            pdu1ActionTreeRules.Add(pdu1FinishedRun);
            ScriptComm pdu1ActionTree = new ScriptComm
            {

                Name = "PDUActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            pdu1FinishedRun.Add(pdu1ActionTree);
            // SupplementalCooler is the last editor section that also has an action tree. The five
            // editor types after it, Import through CracFailureAnalysis, have none.
            RulesContainer supplementalCoolerRules = new RulesContainer
            {

                Name = "SupplementalCooler"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(supplementalCoolerRules);
            ActionRunRule supplementalCoolerBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            supplementalCoolerRules.Add(supplementalCoolerBuildSpec);
            ScriptComm supplementalCoolerEditor = new ScriptComm
            {

                Name = "SupplementalCoolerEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // SupplementalCooler's BuildSpec chain is complete: Editors, SupplementalCooler,
            // BuildSpec, SupplementalCoolerEditor.
            supplementalCoolerBuildSpec.Add(supplementalCoolerEditor);
            // The restriction on this container and the rule inside it are both named
            // "PostRefreshValues". In every other editor's refresh container the restriction
            // and the rule name are the same string.
            RulesContainer supplementalCoolerRefreshValuesRules = new RulesContainer
            {

                Name = "SupplementalCooler RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(supplementalCoolerRefreshValuesRules);
            ActionRunRule supplementalCoolerPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            supplementalCoolerRefreshValuesRules.Add(supplementalCoolerPostRefreshValues);
            ScriptComm supplementalCoolerEditorRefresh = new ScriptComm
            {

                Name = "SupplementalCoolerEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            supplementalCoolerPostRefreshValues.Add(supplementalCoolerEditorRefresh);
            RulesContainer supplementalCoolerApplyValuesRules = new RulesContainer
            {

                Name = "SupplementalCooler ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(supplementalCoolerApplyValuesRules);
            ActionRunRule supplementalCoolerApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            supplementalCoolerApplyValuesRules.Add(supplementalCoolerApplyValues);
            ScriptComm supplementalCoolerEditorApply = new ScriptComm
            {

                Name = "SupplementalCoolerEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            supplementalCoolerApplyValues.Add(supplementalCoolerEditorApply);
            RulesContainer supplementalCoolerValidateValuesRules = new RulesContainer
            {

                Name = "SupplementalCooler ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(supplementalCoolerValidateValuesRules);
            ActionRunRule supplementalCoolerValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            supplementalCoolerValidateValuesRules.Add(supplementalCoolerValidateValues);
            ScriptComm supplementalCoolerEditorValidate = new ScriptComm
            {

                Name = "SupplementalCoolerEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            supplementalCoolerValidateValues.Add(supplementalCoolerEditorValidate);
            // SupplementalCooler Action Tree is added as ActionTrees' eleventh child.
            RulesContainer supplementalCoolerActionTreeRules = new RulesContainer
            {

                Name = "SupplementalCooler Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(supplementalCoolerActionTreeRules);
            ActionRunRule supplementalCoolerFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.SupplementalCooler"
            };
            supplementalCoolerActionTreeRules.Add(supplementalCoolerFinishedRun);
            ScriptComm supplementalCoolerActionTree = new ScriptComm
            {

                Name = "SupplementalCoolerActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            supplementalCoolerFinishedRun.Add(supplementalCoolerActionTree);
            // Import, Energy, AdvPostProcessing, Macro and CracFailureAnalysis each have editor
            // stages in this method but no action-tree container.
            RulesContainer importRules = new RulesContainer
            {

                Name = "Import"
                , ActionRestriction = "BuildSpec"
            };
            // Import's four stage containers go into Editors like the others. With no action tree,
            // the Import section ends after its ValidateValues script.
            editorsRules.Add(importRules);
            ActionRunRule importBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            importRules.Add(importBuildSpec);
            ScriptComm importEditor = new ScriptComm
            {

                Name = "ImportEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            importBuildSpec.Add(importEditor);
            RulesContainer importRefreshValuesRules = new RulesContainer
            {

                Name = "Import RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(importRefreshValuesRules);
            ActionRunRule importPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            importRefreshValuesRules.Add(importPostRefreshValues);
            ScriptComm importEditorRefresh = new ScriptComm
            {

                Name = "ImportEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            importPostRefreshValues.Add(importEditorRefresh);
            RulesContainer importApplyValuesRules = new RulesContainer
            {

                Name = "Import ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(importApplyValuesRules);
            ActionRunRule importApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            importApplyValuesRules.Add(importApplyValues);
            ScriptComm importEditorApply = new ScriptComm
            {

                Name = "ImportEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            importApplyValues.Add(importEditorApply);
            RulesContainer importValidateValuesRules = new RulesContainer
            {

                Name = "Import ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(importValidateValuesRules);
            ActionRunRule importValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            importValidateValuesRules.Add(importValidateValues);
            ScriptComm importEditorValidate = new ScriptComm
            {

                Name = "ImportEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            importValidateValues.Add(importEditorValidate);
            // Energy's containers use the word Energy while its scripts use EnergyCalc. For
            // example, the Energy RefreshValues container runs EnergyCalcEditorRefresh.
            RulesContainer energyRules = new RulesContainer
            {

                Name = "Energy"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(energyRules);
            ActionRunRule energyBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            energyRules.Add(energyBuildSpec);
            // The scripts in this section are named "EnergyCalcEditor…", not after the container
            // name "Energy".
            ScriptComm energyCalcEditor = new ScriptComm
            {

                Name = "EnergyCalcEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            energyBuildSpec.Add(energyCalcEditor);
            RulesContainer energyRefreshValuesRules = new RulesContainer
            {

                Name = "Energy RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(energyRefreshValuesRules);
            ActionRunRule energyPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            energyRefreshValuesRules.Add(energyPostRefreshValues);
            // This initializer lists ScriptEngineName last, like the Block scripts. It is the only
            // Energy script written this way, and it ends with the same values as the others.
            ScriptComm energyCalcEditorRefresh = new ScriptComm
            {

                Name = "EnergyCalcEditorRefresh"
                , ExecuteImmediately = true
                , UseScriptEntry = true
                , ScriptEngineName = "GUI"
            };
            energyPostRefreshValues.Add(energyCalcEditorRefresh);
            RulesContainer energyApplyValuesRules = new RulesContainer
            {

                Name = "Energy ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(energyApplyValuesRules);
            ActionRunRule energyApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            energyApplyValuesRules.Add(energyApplyValues);
            ScriptComm energyCalcEditorApply = new ScriptComm
            {

                Name = "EnergyCalcEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            energyApplyValues.Add(energyCalcEditorApply);
            RulesContainer energyValidateValuesRules = new RulesContainer
            {

                Name = "Energy ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(energyValidateValuesRules);
            ActionRunRule energyValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            energyValidateValuesRules.Add(energyValidateValues);
            ScriptComm energyCalcEditorValidate = new ScriptComm
            {

                Name = "EnergyCalcEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            energyValidateValues.Add(energyCalcEditorValidate);
            // The container names use AdvPostProcessing, while the locals are spelled
            // advancedPostProcessing. Only the strings go into the rule tree.
            RulesContainer advancedPostProcessingRules = new RulesContainer
            {

                Name = "AdvPostProcessing"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(advancedPostProcessingRules);
            ActionRunRule advancedPostProcessingBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            advancedPostProcessingRules.Add(advancedPostProcessingBuildSpec);
            ScriptComm advancedPostProcessingEditor = new ScriptComm
            {

                Name = "AdvPostProcessingEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            advancedPostProcessingBuildSpec.Add(advancedPostProcessingEditor);
            RulesContainer advancedPostProcessingRefreshValuesRules = new RulesContainer
            {

                Name = "AdvPostProcessing RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(advancedPostProcessingRefreshValuesRules);
            ActionRunRule advancedPostProcessingPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            advancedPostProcessingRefreshValuesRules.Add(advancedPostProcessingPostRefreshValues);
            ScriptComm advancedPostProcessingEditorRefresh = new ScriptComm
            {

                Name = "AdvPostProcessingEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            advancedPostProcessingPostRefreshValues.Add(advancedPostProcessingEditorRefresh);
            RulesContainer advancedPostProcessingApplyValuesRules = new RulesContainer
            {

                Name = "AdvPostProcessing ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(advancedPostProcessingApplyValuesRules);
            ActionRunRule advancedPostProcessingApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            advancedPostProcessingApplyValuesRules.Add(advancedPostProcessingApplyValues);
            ScriptComm advancedPostProcessingEditorApply = new ScriptComm
            {

                Name = "AdvPostProcessingEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            advancedPostProcessingApplyValues.Add(advancedPostProcessingEditorApply);
            RulesContainer advancedPostProcessingValidateValuesRules = new RulesContainer
            {

                Name = "AdvPostProcessing ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(advancedPostProcessingValidateValuesRules);
            ActionRunRule advancedPostProcessingValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            advancedPostProcessingValidateValuesRules.Add(advancedPostProcessingValidateValues);
            ScriptComm advancedPostProcessingEditorValidate = new ScriptComm
            {

                Name = "AdvPostProcessingEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            advancedPostProcessingValidateValues.Add(advancedPostProcessingEditorValidate);
            // Macro follows the four-stage editor layout with no action tree. Its scripts are
            // MacroEditor, MacroEditorRefresh, MacroEditorApply and MacroEditorValidate.
            RulesContainer macroRules = new RulesContainer
            {

                Name = "Macro"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(macroRules);
            ActionRunRule macroBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            macroRules.Add(macroBuildSpec);
            ScriptComm macroEditor = new ScriptComm
            {

                Name = "MacroEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            macroBuildSpec.Add(macroEditor);
            RulesContainer macroRefreshValuesRules = new RulesContainer
            {

                Name = "Macro RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(macroRefreshValuesRules);
            ActionRunRule macroPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            macroRefreshValuesRules.Add(macroPostRefreshValues);
            ScriptComm macroEditorRefresh = new ScriptComm
            {

                Name = "MacroEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            macroPostRefreshValues.Add(macroEditorRefresh);
            RulesContainer macroApplyValuesRules = new RulesContainer
            {

                Name = "Macro ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(macroApplyValuesRules);
            ActionRunRule macroApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            macroApplyValuesRules.Add(macroApplyValues);
            ScriptComm macroEditorApply = new ScriptComm
            {

                Name = "MacroEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            macroApplyValues.Add(macroEditorApply);
            RulesContainer macroValidateValuesRules = new RulesContainer
            {

                Name = "Macro ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(macroValidateValuesRules);
            ActionRunRule macroValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            macroValidateValuesRules.Add(macroValidateValues);
            ScriptComm macroEditorValidate = new ScriptComm
            {

                Name = "MacroEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            macroValidateValues.Add(macroEditorValidate);
            // CracFailureAnalysis is a separate editor from Crac. None of its container or script
            // names is the same string as a Crac one, only its restrictions are shared, and it has
            // no action tree.
            RulesContainer cracFailureAnalysisRules = new RulesContainer
            {

                Name = "CracFailureAnalysis"
                , ActionRestriction = "BuildSpec"
            };
            editorsRules.Add(cracFailureAnalysisRules);
            ActionRunRule cracFailureAnalysisBuildSpec = new ActionRunRule
            {

                Name = "BuildSpec"
            };
            cracFailureAnalysisRules.Add(cracFailureAnalysisBuildSpec);
            ScriptComm cracFailureAnalysisEditor = new ScriptComm
            {

                Name = "CracFailureAnalysisEditor"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cracFailureAnalysisBuildSpec.Add(cracFailureAnalysisEditor);
            RulesContainer cracFailureAnalysisRefreshValuesRules = new RulesContainer
            {

                Name = "CracFailureAnalysis RefreshValues"
                , ActionRestriction = "PostRefreshValues"
            };
            editorsRules.Add(cracFailureAnalysisRefreshValuesRules);
            ActionRunRule cracFailureAnalysisPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            cracFailureAnalysisRefreshValuesRules.Add(cracFailureAnalysisPostRefreshValues);
            ScriptComm cracFailureAnalysisEditorRefresh = new ScriptComm
            {

                Name = "CracFailureAnalysisEditorRefresh"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cracFailureAnalysisPostRefreshValues.Add(cracFailureAnalysisEditorRefresh);
            RulesContainer cracFailureAnalysisApplyValuesRules = new RulesContainer
            {

                Name = "CracFailureAnalysis ApplyValues"
                , ActionRestriction = "ApplyValues"
            };
            editorsRules.Add(cracFailureAnalysisApplyValuesRules);
            ActionRunRule cracFailureAnalysisApplyValues = new ActionRunRule
            {

                Name = "ApplyValues"
            };
            cracFailureAnalysisApplyValuesRules.Add(cracFailureAnalysisApplyValues);
            ScriptComm cracFailureAnalysisEditorApply = new ScriptComm
            {

                Name = "CracFailureAnalysisEditorApply"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            cracFailureAnalysisApplyValues.Add(cracFailureAnalysisEditorApply);
            RulesContainer cracFailureAnalysisValidateValuesRules = new RulesContainer
            {

                Name = "CracFailureAnalysis ValidateValues"
                , ActionRestriction = "ValidateValues"
            };
            editorsRules.Add(cracFailureAnalysisValidateValuesRules);
            ActionRunRule cracFailureAnalysisValidateValues = new ActionRunRule
            {

                Name = "ValidateValues"
            };
            cracFailureAnalysisValidateValuesRules.Add(cracFailureAnalysisValidateValues);
            ScriptComm cracFailureAnalysisEditorValidate = new ScriptComm
            {

                Name = "CracFailureAnalysisEditorValidate"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // Last addition to Editors, which now holds fifty-seven containers. The containers
            // that follow attach only to Main, RSF or ActionTrees.
            cracFailureAnalysisValidateValues.Add(cracFailureAnalysisEditorValidate);
            // The library browser container sits directly under "Main" and is selected by the key
            // "Library Browser", which includes a space. It has no ActionRestriction, so its rule
            // name alone decides the stage.
            RulesContainer libraryBrowserRules = new RulesContainer
            {

                Name = "LibraryBrowser"
                , RuleKeys = "Library Browser"
            };
            // LibraryBrowser becomes Main's fifth child. It holds a single rule,
            // PostRefreshValues.
            mainRules.Add(libraryBrowserRules);
            ActionRunRule libraryBrowserPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            libraryBrowserRules.Add(libraryBrowserPostRefreshValues);
            // First of three ScriptComm objects named LibraryCatalogFilter. This one hangs under
            // LibraryBrowser, and the other two hang under LibraryReference.
            ScriptComm libraryCatalogFilter = new ScriptComm
            {

                Name = "LibraryCatalogFilter"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            libraryBrowserPostRefreshValues.Add(libraryCatalogFilter);
            // The Browser panel's Overview tab asks for its Rebuild rule under the key
            // "Overview Tab"; the script fills the tab's tree with the room and its objects.
            RulesContainer overviewRules = new RulesContainer
            {

                Name = "Overview"
                , RuleKeys = "Overview Tab"
            };
            // Overview becomes Main's sixth child. Its key, Overview Tab, contains a space, while
            // the container name Overview does not.
            mainRules.Add(overviewRules);
            // The rule is named Rebuild. No other rule in the method uses that name.
            ActionRunRule overviewRebuild = new ActionRunRule
            {

                Name = "Rebuild"
            };
            overviewRules.Add(overviewRebuild);
            ScriptComm overviewTree = new ScriptComm
            {

                Name = "OverviewTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            overviewRebuild.Add(overviewTree);
            // The Browser panel's search view runs its Activate rule under the key "Main Search"
            // when a search is started; the script lists the objects found.
            RulesContainer mainSearchRules = new RulesContainer
            {

                Name = "MainSearch"
                , RuleKeys = "Main Search"
            };
            // MainSearch becomes Main's seventh child. The container and its script share the name
            // MainSearch, while the key is Main Search, with a space.
            mainRules.Add(mainSearchRules);
            // An Activate rule. The same rule name appears under LibraryReference and under each
            // of the three RSF children.
            ActionRunRule mainSearchActivate = new ActionRunRule
            {

                Name = "Activate"
            };
            mainSearchRules.Add(mainSearchActivate);
            ScriptComm mainSearch = new ScriptComm
            {

                Name = "MainSearch"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            mainSearchActivate.Add(mainSearch);
            // The library reference container runs a script named "LibraryCatalogFilter" on both
            // "Activate" and "PostRefreshValues". The library browser's refresh stage uses the
            // same name. All three entries are separate ScriptComm objects that name one script
            // entry, so editing that script affects all three places.
            RulesContainer libraryReferenceRules = new RulesContainer
            {

                Name = "LibraryReference"
                , RuleKeys = "Library Reference"
            };
            // LibraryReference becomes Main's eighth child. It is the only container in the method
            // that holds two rules, Activate and PostRefreshValues.
            mainRules.Add(libraryReferenceRules);
            ActionRunRule activate = new ActionRunRule
            {

                Name = "Activate"
            };
            libraryReferenceRules.Add(activate);
            // Second LibraryCatalogFilter object, placed under the Activate rule.
            ScriptComm activateCatalogFilter = new ScriptComm
            {

                Name = "LibraryCatalogFilter"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            activate.Add(activateCatalogFilter);
            ActionRunRule libraryPostRefreshValues = new ActionRunRule
            {

                Name = "PostRefreshValues"
            };
            // Added to LibraryReference after Activate, so the container gets Activate first and
            // PostRefreshValues second.
            libraryReferenceRules.Add(libraryPostRefreshValues);
            // Third LibraryCatalogFilter object. Its properties are identical to those of the two
            // before it.
            ScriptComm postRefreshCatalogFilter = new ScriptComm
            {

                Name = "LibraryCatalogFilter"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            libraryPostRefreshValues.Add(postRefreshCatalogFilter);
            // The RSF branch groups the solver file generators. Each child container is selected
            // by its own key, and each runs its script on "Activate" through the "RSF" script
            // engine, not the GUI engine.
            RulesContainer rsfRules = new RulesContainer
            {

                Name = "RSF"
            };
            // RSF becomes Main's ninth and last child. RSF sets only its name, and each of its
            // three children sets a RuleKeys value.
            mainRules.Add(rsfRules);
            RulesContainer paraRules = new RulesContainer
            {

                Name = "Para"
                , RuleKeys = "GeneratePara"
            };
            // Para's key, GeneratePara, is also the name of the script it runs.
            rsfRules.Add(paraRules);
            ActionRunRule paraActivate = new ActionRunRule
            {

                Name = "Activate"
            };
            paraRules.Add(paraActivate);
            ScriptComm generatePara = new ScriptComm
            {

                Name = "GeneratePara"
                , ScriptEngineName = "RSF"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            paraActivate.Add(generatePara);
            // The key here is "GenerateEnergyPara", while the container name is "EP_Para". Callers
            // select this container by the key, not by the name.
            RulesContainer ep_ParaRules = new RulesContainer
            {

                Name = "EP_Para"
                , RuleKeys = "GenerateEnergyPara"
            };
            rsfRules.Add(ep_ParaRules);
            ActionRunRule energyParaActivate = new ActionRunRule
            {

                Name = "Activate"
            };
            ep_ParaRules.Add(energyParaActivate);
            ScriptComm generateEnergyPara = new ScriptComm
            {

                Name = "GenerateEnergyPara"
                , ScriptEngineName = "RSF"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            energyParaActivate.Add(generateEnergyPara);
            // Model follows the Para layout: the key GenerateModel, an Activate rule, and a script
            // named after the key on the RSF engine.
            RulesContainer modelRules = new RulesContainer
            {

                Name = "Model"
                , RuleKeys = "GenerateModel"
            };
            rsfRules.Add(modelRules);
            ActionRunRule modelActivate = new ActionRunRule
            {

                Name = "Activate"
            };
            modelRules.Add(modelActivate);
            ScriptComm generateModel = new ScriptComm
            {

                Name = "GenerateModel"
                , ScriptEngineName = "RSF"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            // RSF now has its three generators, the only scripts in the method on the RSF engine.
            modelActivate.Add(generateModel);
            // Group Action Tree is ActionTrees' twelfth child and is added after the RSF branch.
            // The container says Group, while the rule binds GeometryGroup.
            RulesContainer groupActionTreeRules = new RulesContainer
            {

                Name = "Group Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(groupActionTreeRules);
            ActionRunRule groupFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.GeometryGroup"
            };
            groupActionTreeRules.Add(groupFinishedRun);
            ScriptComm groupActionTree = new ScriptComm
            {

                Name = "GroupActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            groupFinishedRun.Add(groupActionTree);
            // Multi Selection Action Tree is added as ActionTrees' thirteenth child.
            RulesContainer multiSelectionActionTreeRules = new RulesContainer
            {

                Name = "Multi Selection Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(multiSelectionActionTreeRules);
            // The multi-selection action tree binds to a type from the Comm framework namespace,
            // not the CoolSim namespace. Its string must follow that framework type's name.
            ActionRunRule multiSelectionFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.Comm.Graphics.Setup.MultiselectionComm"
            };
            multiSelectionActionTreeRules.Add(multiSelectionFinishedRun);
            ScriptComm multiSelectionActionTree = new ScriptComm
            {

                Name = "MultiSelectionActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            multiSelectionFinishedRun.Add(multiSelectionActionTree);
            // Duct Action Tree is added as ActionTrees' fourteenth child. The container and script
            // say Duct, and the rule below names NewDuct.
            RulesContainer ductActionTreeRules = new RulesContainer
            {

                Name = "Duct Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            actionTreesRules.Add(ductActionTreeRules);
            // The duct action tree is bound to the type named NewDuct.
            ActionRunRule ductFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.NewDuct"
            };
            ductActionTreeRules.Add(ductFinishedRun);
            ScriptComm ductActionTree = new ScriptComm
            {

                Name = "DuctActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            ductFinishedRun.Add(ductActionTree);
            // Like the other non-Room trees, the Sensor action tree is matched only by the
            // "FinishedRun" restriction and the Sensor type.
            RulesContainer sensorActionTreeRules = new RulesContainer
            {

                Name = "Sensor Action Tree"
                , ActionRestriction = "FinishedRun"
            };
            // Sensor Action Tree is added as ActionTrees' fifteenth child. Sensor has no editor
            // stages in this method.
            actionTreesRules.Add(sensorActionTreeRules);
            ActionRunRule sensorFinishedRun = new ActionRunRule
            {

                Name = "FinishedRun"
                , ForObjectType = "Welvoro.CoolSim.Comms.Sensor"
            };
            sensorActionTreeRules.Add(sensorFinishedRun);
            ScriptComm sensorActionTree = new ScriptComm
            {

                Name = "SensorActionTree"
                , ScriptEngineName = "GUI"
                , ExecuteImmediately = true
                , UseScriptEntry = true
            };
            sensorFinishedRun.Add(sensorActionTree);
            // The chiller's and the pump's action trees share one script.
            foreach (string plant in new[] { "Chiller", "Pump" })
            {
                // For plant = "Chiller", the container is named "Chiller Action Tree" with the
                // restriction FinishedRun, the same shape as the hand-written action trees. For
                // "Pump" it is "Pump Action Tree". These become ActionTrees' sixteenth and
                // seventeenth children.
                RulesContainer plantActionTreeRules = new RulesContainer { Name = plant + " Action Tree", ActionRestriction = "FinishedRun" };
                // Each pass adds a new container, and no RuleKeys is set, as with every non-Room
                // action tree.
                actionTreesRules.Add(plantActionTreeRules);
                // The type string is built by concatenation: "Welvoro.CoolSim.Comms." + "Pump"
                // gives "Welvoro.CoolSim.Comms.Pump". A new array entry produces a type string the
                // same way, with no compile-time check that the type exists.
                ActionRunRule plantFinishedRun = new ActionRunRule { Name = "FinishedRun", ForObjectType = "Welvoro.CoolSim.Comms." + plant };
                plantActionTreeRules.Add(plantFinishedRun);
                // The ScriptComm is created inline and kept in no local. Both passes give it the
                // fixed name PlantActionTree, not a name built from the loop variable.
                plantFinishedRun.Add(new ScriptComm { Name = "PlantActionTree", ScriptEngineName = "GUI", ExecuteImmediately = true, UseScriptEntry = true });
            }
            // The tree is attached to the application only after every container, rule and script
            // has been added, so the application never holds a half-built rule system. The same
            // instance is returned so the caller can keep a reference without looking it up.
            application.Add(rules);
            // The returned object is the same instance just added to the application. The method
            // is virtual, so a derived class can override it.
            return rules;
        }
    }
}
