using System;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.Scripts
{
// MacroEditor
[CompiledScript("MacroEditor")]
public class MacroEditor : CompiledScriptEntry
{
    /// <summary>
    /// Returns true only when the context's RuleAction data item equals "BuildSpec" and the Target
    /// object's type passes the EditorViewSpec check; for example, RuleAction "BuildSpec" with an
    /// EditorViewSpec target gives true, and any other RuleAction gives false.
    /// </summary>
    public override bool CanRun( ICommContext context ) 
    {
        bool wrongParent = false;
                
        // The two-argument Equals gives false, not an exception, when the item is null, so a
        // missing RuleAction just rejects the run.
        dynamic basicInfoComm = context.GetDataItem("RuleAction"); 
        if (!Equals(basicInfoComm, "BuildSpec")) 
            wrongParent = true;

        dynamic currentTarget = context.GetObject("Target");
        // The type check runs only when the RuleAction test has passed, so the target's type is
        // not inspected for other actions.
        if (!wrongParent && !CommFactory.IsOfType(currentTarget.GetType(), "EditorViewSpec"))
            wrongParent = true;

        return !wrongParent;
    }

    /// <summary>
    /// Builds the editor layout by adding six tabbed groups to the target, in this order: General,
    /// Inputs, Variables, Results, Script and Advanced. Editors are then filled in for the macro's
    /// property paths.
    /// </summary>
    public override void DoWork( ICommContext context ) 
    {
        dynamic currentTarget = context.GetObject("Target");
        IGuiSetupAid setupAid = currentTarget.GetGuiAid(); 
        // Nothing is added to the target unless the front copy from the setup aid passes the
        // IMacroComm check; otherwise the method returns before any label or group is created.
        dynamic frontCopy = setupAid.GetFrontCopy(context);
        if ( !CommFactory.IsOfType(frontCopy.GetType(), "IMacroComm") ) 
            return;

        // Each label key is the same property path that is later passed to UpdateViewSpecForPath
        // or GetViewSpecForPath, so renaming a path means changing both places.
        setupAid.AddLabel("RunType", "Run Type");
        setupAid.AddLabel("MacroMode", "Mode Type");
        setupAid.AddLabel("ReturnType", "Return Type");
        setupAid.AddLabel("ListenerPaths", "Listener Paths");
        setupAid.AddLabel("ScriptPaths", "Script Paths");
        setupAid.AddLabel("IsInitializedAtStart", "Is Initialized At Start");
        setupAid.AddLabel("IsRunAtStart", "Is Run At Start");
        setupAid.AddLabel("IsCompiledAtStart", "Is Compiled At Start");
        setupAid.AddLabel("IsDisabled", "Is Disabled");
        setupAid.AddLabel("IsStoppingOthersAtStart", "Is Stopping Others At Start");
        setupAid.AddLabel("IsRunOnGuiThread", "Is Run On Gui Thread");
        setupAid.AddLabel("IsGuiAvailable", "Is Gui Available");
        setupAid.AddLabel("IsToGenerateViewSpecInputForm", "Show Input Form");

        // Two named BoolComm values, one true and one false, are put into the aid's temporary
        // store with the current context.
        BoolComm yesRadio = new BoolComm(true) {Name="YesRadio"};
        setupAid.AddToTemp(yesRadio, context);
        BoolComm noRadio = new BoolComm(false) {Name="NoRadio"};
        setupAid.AddToTemp(noRadio, context);


        // Each editor group below is attached to its parent with Add before
        // UpdateContainerViewSpec is called on it, and each holds one vertical layout docked to
        // fill it, set up in the same order.
        EditorGroupViewSpec generalContainer = new EditorGroupViewSpec { Name = "General", Label = "General", ScrollType = ScrollTypes.Both };
        currentTarget.Add(generalContainer);
        setupAid.UpdateContainerViewSpec(generalContainer, context); 
        // Only this layout sets sizes, margins and padding; margins and padding are 5 on every
        // side, while the other tabs' layouts set just Name and Dock.
        VerticalLayoutViewSpec generalVertLayout = new VerticalLayoutViewSpec { Name = "GeneralVertLayout", Width = -1, Height = -1, LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding = 5, Dock = AlignmentTypes.DockFill };
        generalContainer.Add(generalVertLayout);
        setupAid.UpdateContainerViewSpec(generalVertLayout, context); 
        // The line groups in this method are never passed to UpdateContainerViewSpec; their
        // children come either from Add or from being passed as the target of GetViewSpecForPath.
        LineGroupViewSpec mainLineGroup = new LineGroupViewSpec { Name = "MainControls", Label = "", ShowBorder = false };
        generalVertLayout.Add(mainLineGroup);

        // Choices and ChoiceLabels are comma lists matched by position, five entries each, so
        // "RepeatN" is shown as "Repeat N Times"; adding a value to one list needs a label in the
        // same spot of the other.
        ChoiceViewSpec runTypeCtrl = new ChoiceViewSpec { Name = "RunType", Choices = "RunOnce,Repeat,RepeatN,RepeatUntil,Scheduled", ChoiceLabels = "Run Once,Repeat,Repeat N Times,Repeat Until,Scheduled" };
        // Unlike the containers, each choice control is updated for its path before it is added to
        // the line group.
        setupAid.UpdateViewSpecForPath("RunType", runTypeCtrl, context);
        mainLineGroup.Add(runTypeCtrl); 

        // Four modes, with stored names and labels paired by position, for example "ScriptEntry"
        // shown as "Script Entry".
        ChoiceViewSpec modeTypeCtrl = new ChoiceViewSpec { Name = "MacroMode", Choices = "SingleExpression,Script,Template,ScriptEntry", ChoiceLabels = "Single Expression,Script,Template,Script Entry" };
        setupAid.UpdateViewSpecForPath("MacroMode", modeTypeCtrl, context);
        mainLineGroup.Add(modeTypeCtrl); 

        // Five return types; each "Restricted" value keeps its place in both lists.
        ChoiceViewSpec returnTypeCtrl = new ChoiceViewSpec { Name = "ReturnType", Choices = "None,SingleValue,SingleValueRestricted,MultipleValues,MultipleValuesRestricted", ChoiceLabels = "None,Single Value,Single Value Restricted,Multiple Values,Multiple Values Restricted" };
        setupAid.UpdateViewSpecForPath("ReturnType", returnTypeCtrl, context);
        mainLineGroup.Add(returnTypeCtrl); 



        LineGroupViewSpec macroTypeOptionsGroup = new LineGroupViewSpec { Name = "MacroOptions", Label = "Options", ShowBorder = true };
        generalVertLayout.Add(macroTypeOptionsGroup);   

        // These option editors are not built here: each is requested by path with the options
        // group passed in as its target, in the order they should appear.
        setupAid.GetViewSpecForPath("IsInitializedAtStart", macroTypeOptionsGroup, true, context);
        setupAid.GetViewSpecForPath("IsRunAtStart", macroTypeOptionsGroup, true, context);
        setupAid.GetViewSpecForPath("IsCompiledAtStart", macroTypeOptionsGroup, true, context);
        setupAid.GetViewSpecForPath("IsDisabled", macroTypeOptionsGroup, true, context);
        setupAid.GetViewSpecForPath("IsStoppingOthersAtStart", macroTypeOptionsGroup, true, context);
        setupAid.GetViewSpecForPath("IsRunOnGuiThread", macroTypeOptionsGroup, true, context);
        setupAid.GetViewSpecForPath("IsGuiAvailable", macroTypeOptionsGroup, true, context);


        EditorGroupViewSpec inputsGroup = new EditorGroupViewSpec { Name = "Inputs", Label = "Inputs", ScrollType = ScrollTypes.Both };
        currentTarget.Add(inputsGroup);
        setupAid.UpdateContainerViewSpec(inputsGroup, context); 
        VerticalLayoutViewSpec inputsVertLayout = new VerticalLayoutViewSpec { Dock = AlignmentTypes.DockFill, Name="InputsVertLayout"};
        inputsGroup.Add(inputsVertLayout);
        setupAid.UpdateContainerViewSpec(inputsVertLayout, context); 

        LineGroupViewSpec macroInputsOptionsGroup = new LineGroupViewSpec { Name = "InputOptions", Label = "Input Options", ShowBorder = true };
        inputsVertLayout.Add(macroInputsOptionsGroup);   

        // The Inputs tab carries only this one option in its bordered group.
        setupAid.GetViewSpecForPath("IsToGenerateViewSpecInputForm", macroInputsOptionsGroup, true, context);


        // The Variables and Results tabs get a group and layout but no controls from this method.
        EditorGroupViewSpec variablesGroup = new EditorGroupViewSpec { Name = "Variables", Label = "Variables", ScrollType = ScrollTypes.Both };
        currentTarget.Add(variablesGroup);
        setupAid.UpdateContainerViewSpec(variablesGroup, context); 
        VerticalLayoutViewSpec variablesVertLayout = new VerticalLayoutViewSpec { Dock = AlignmentTypes.DockFill, Name="VariablesVertLayout"};
        variablesGroup.Add(variablesVertLayout);
        setupAid.UpdateContainerViewSpec(variablesVertLayout, context); 

        EditorGroupViewSpec resultsGroup = new EditorGroupViewSpec { Name = "Results", Label = "Results", ScrollType = ScrollTypes.Both };
        currentTarget.Add(resultsGroup);
        setupAid.UpdateContainerViewSpec(resultsGroup, context); 
        VerticalLayoutViewSpec resultsVertLayout = new VerticalLayoutViewSpec { Dock = AlignmentTypes.DockFill, Name="ResultsVertLayout"};
        resultsGroup.Add(resultsVertLayout);
        setupAid.UpdateContainerViewSpec(resultsVertLayout, context); 

        EditorGroupViewSpec scriptGroup = new EditorGroupViewSpec { Name = "Script", Label = "Script", ScrollType = ScrollTypes.Both };
        currentTarget.Add(scriptGroup);
        setupAid.UpdateContainerViewSpec(scriptGroup, context); 
        VerticalLayoutViewSpec scriptVertLayout = new VerticalLayoutViewSpec { Dock = AlignmentTypes.DockFill, Name="ScriptVertLayout" };
        scriptGroup.Add(scriptVertLayout);
        setupAid.UpdateContainerViewSpec(scriptVertLayout, context); 


        // The bordered Paths group sits inside the Script tab's layout and holds the listener and
        // script path editors.
        LineGroupViewSpec pathsGroup = new LineGroupViewSpec { Name = "Paths", Label = "Paths", ShowBorder = true };
        scriptVertLayout.Add(pathsGroup);   

        setupAid.GetViewSpecForPath("ListenerPaths", pathsGroup, true, context);
        setupAid.GetViewSpecForPath("ScriptPaths", pathsGroup, true, context);


        // Advanced is the last group added to the target, after Script.
        EditorGroupViewSpec advancedGroup = new EditorGroupViewSpec { Name = "Advanced", Label = "Advanced", ScrollType = ScrollTypes.Both };
        currentTarget.Add(advancedGroup);
        setupAid.UpdateContainerViewSpec(advancedGroup, context); 
        VerticalLayoutViewSpec advancedVertLayout = new VerticalLayoutViewSpec { Name="AdvancedVertLayout", Dock = AlignmentTypes.DockFill };
        advancedGroup.Add(advancedVertLayout);
        setupAid.UpdateContainerViewSpec(advancedVertLayout, context); 

        // The analyzer view is not added with Add; it goes to InitializeAnalyzer together with the
        // target, after all six groups have been attached.
        EditorAnalyzerViewSpec analyzerGroup = new EditorAnalyzerViewSpec();
        setupAid.InitializeAnalyzer(analyzerGroup, currentTarget, context);
    }
}
}
