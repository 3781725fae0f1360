/*
 * Builds the editor form for an energy-results object when a rule asks for a view spec. CanRun
 * admits only a BuildSpec rule action whose target is an EditorViewSpec, and DoWork then fills
 * that target through the GUI setup aid the target supplies. DoWork works on the aid's front copy
 * and stops without changes unless that copy is an EnergyResultsComm. It first registers captions
 * and two temporary radio flags. It then adds a General page with cooling-power and cost groups
 * and a Currency page whose culture list comes from the front copy, and it finishes by setting up
 * an analyzer and keeping the aid synchronized.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using System.Globalization;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// Both methods read the context object named Target through dynamic dispatch, so DoWork's
    /// calls to GetGuiAid, Label and Add resolve only at run time on the type that CanRun checked.
    /// </summary>
    [CompiledScript("EnergyCalcEditor")]
    public class EnergyCalcEditor : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // Starts as passing, and each check below can only set it to failed.
            bool fail = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");

            // The static object.Equals gives value equality for a string action, so a null action
            // or any value other than BuildSpec fails.
            if (!(Equals(ruleAction, "BuildSpec")))
                fail = true;

            dynamic target = context.GetObject("Target");
            // Because this short-circuits on fail, GetType runs on the target only after the
            // action has matched, and the type test is done by type name string.
            if ((fail==false) && (!(CommFactory.IsOfType(target.GetType(), "EditorViewSpec")))){ fail = true; }
            return (fail == false);
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            // The dynamic target's aid is cast here so that all the form-building calls below bind
            // at compile time.
            IGuiSetupAid aid = ((IGuiSetupAid)target.GetGuiAid());

            dynamic frontCopy = aid.GetFrontCopy(context);

            if (!(CommFactory.IsOfType(frontCopy.GetType(), "EnergyResultsComm"))) 
            { 
                // no changes made to frontCopy at all.
                return;
            }

            // The label is set only after the type check, so a non-energy front copy leaves the
            // target's label unchanged.
            target.Label = "Energy Calculation";

            // The front copy's culture list is read before any view is built and feeds the culture
            // choice on the Currency page.
            List<CultureInfoForEnergy> cultures = frontCopy.GetCultureInformation(context);

            // Each key matches a path passed later to GetViewSpecForPath or UpdateViewSpecForPath.
            // The two other-power paths share one caption because one of them sits in each power
            // group.
            aid.AddLabel("Measured Cooling Power", "Measured cooling power");
            aid.AddLabel("Measured Fan Power", "Measured fan power");
            aid.AddLabel("Yes Measured Other Power", "Other power in the room");
            aid.AddLabel("No Measured Other Power", "Other power in the room");
            aid.AddLabel("Cooling Type", "COP");
            aid.AddLabel("Total Fan Power", "Fan power");
            aid.AddLabel("CultureName", "Format like");
            aid.AddLabel("Currency Symbol", "Symbol");
            aid.AddLabel("Currency Decimal Separator", "Decimal separator");
            aid.AddLabel("Currency Group Separator", "Thousands separator");
            aid.AddLabel("Cost Of Electricity", "Electricity price");
            aid.AddLabel("YesRadio", "Use measured power");
            aid.AddLabel("NoRadio", "Estimate from a COP");
            // These temporary flags share their names with the two radio buttons below: measured
            // power starts true and the COP estimate starts false.
            BoolComm yesRadio = new BoolComm(true);
            yesRadio.Name = "YesRadio";
            aid.AddToTemp(yesRadio, context);
            BoolComm noRadio = new BoolComm(false);
            noRadio.Name = "NoRadio";
            aid.AddToTemp(noRadio, context);

            EditorGroupViewSpec generalPage = new EditorGroupViewSpec()
            {
                Name = "General", Label = "General", ScrollType = ScrollTypes.Both
            };
            
            target.Add(generalPage);

            VerticalLayoutViewSpec generalLayout = new VerticalLayoutViewSpec { Name = "EnergyGeneralLayout" };
            generalPage.Add(generalLayout);
            generalLayout.Add(new NoteViewSpec
            {
                Name = "EnergyNote",
                Kind = "Info",
                Heading = "Used in the report's energy section",
                Label = "The report works out COP, PUE, DCIE, facility power and a yearly electricity cost from the simulated heat load and these values. A COP of 0 leaves COP, PUE and DCIE as N/A."
            });
            LineGroupViewSpec useMeasuredGroup = new LineGroupViewSpec { Name = "UseMeasuredValues", Label = "Cooling power", ShowBorder = true};
            generalLayout.Add(useMeasuredGroup);
            // The grid has one row and two 50 percent columns. The COP radio is placed in column 0
            // and the measured radio in column 1, each by its GridCellViewSpec child.
            GridLayoutViewSpec energyTypeGrid = new GridLayoutViewSpec(){Name="Energy Type", Height = -1, NumRows = 1, NumCols = 2};
            useMeasuredGroup.Add(energyTypeGrid);
            energyTypeGrid.Add(new ColumnViewSpec() { Name = "Column 1", ColumnType = Comm.Base.ColumnSizeType.Percent, ColumnSize = 50 });
            energyTypeGrid.Add(new ColumnViewSpec() { Name = "Column 2", ColumnType = Comm.Base.ColumnSizeType.Percent, ColumnSize = 50 });
            RadioButtonViewSpec noRadioButton = new RadioButtonViewSpec() { Name = "NoRadio", TopPadding = 0 };
            energyTypeGrid.Add(noRadioButton);
            noRadioButton.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 0});
            // The button spec is updated from the NoRadio path, which is the name given to the
            // temporary flag above.
            aid.UpdateViewSpecForPath("NoRadio", noRadioButton, context);
            RadioButtonViewSpec yesRadioButton = new RadioButtonViewSpec() { Name = "YesRadio", TopPadding = 0};
            energyTypeGrid.Add(yesRadioButton);
            yesRadioButton.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 1 });
            aid.UpdateViewSpecForPath("YesRadio", yesRadioButton, context);

            // The COP-estimate fields go in a borderless group, and UpdateContainerViewSpec runs
            // on the group before its three fields are created inside it.
            LineGroupViewSpec copEstimateGroup = new LineGroupViewSpec { Name = "NoOnUseMeasured", Label = "", ShowBorder = false};
            useMeasuredGroup.Add(copEstimateGroup);
            aid.UpdateContainerViewSpec(copEstimateGroup, context);
            aid.GetViewSpecForPath("Cooling Type", copEstimateGroup, true, context);
            aid.GetViewSpecForPath("Total Fan Power", copEstimateGroup, true, context);
            aid.GetViewSpecForPath("No Measured Other Power", copEstimateGroup, true, context);

            // The measured-power fields get a matching borderless group in the same bordered
            // cooling-power box.
            LineGroupViewSpec measuredPowerGroup = new LineGroupViewSpec { Name = "YesOnUseMeasured", Label = "", ShowBorder = false};
            useMeasuredGroup.Add(measuredPowerGroup);
            aid.UpdateContainerViewSpec(measuredPowerGroup, context);
            aid.GetViewSpecForPath("Measured Cooling Power", measuredPowerGroup, true, context);
            aid.GetViewSpecForPath("Measured Fan Power", measuredPowerGroup, true, context);
            aid.GetViewSpecForPath("Yes Measured Other Power", measuredPowerGroup, true, context);

            LineGroupViewSpec costGroup = new LineGroupViewSpec { Name = "CostGroup", Label = "Cost", ShowBorder = true};
            generalLayout.Add(costGroup);
            aid.GetViewSpecForPath("Cost Of Electricity", costGroup, true, context);

            EditorGroupViewSpec currencyPage = new EditorGroupViewSpec()
            {
                Name = "Culture", Label = "Currency", ScrollType = ScrollTypes.Both
            };
            target.Add(currencyPage);
            VerticalLayoutViewSpec currencyLayout = new VerticalLayoutViewSpec(){Name="GeneralVertLayout"};
            currencyPage.Add(currencyLayout);
            LineGroupViewSpec currencyGroup = new LineGroupViewSpec { Name = "Currency", Label = "How the report writes costs", ShowBorder = true };
            currencyLayout.Add(currencyGroup);

            List<KeyValuePair<string, string>> cultureChoices = new List<KeyValuePair<string, string>>();
            foreach (CultureInfoForEnergy c in cultures)
            {
                // GetCultureInfo throws CultureNotFoundException for a name the runtime does not
                // know, which stops the rest of the build.
                CultureInfo cultureInfo = CultureInfo.GetCultureInfo(c.Name);
                // Both names are shown only when they differ. For fr-FR under an English UI this
                // gives "French (France) — français (France)", while en-US gives "English (United
                // States)" once.
                string displayName = (cultureInfo.DisplayName == cultureInfo.NativeName) ? cultureInfo.DisplayName : cultureInfo.DisplayName + " — " + cultureInfo.NativeName;
                // Commas become the look-alike U+201A character, so no display name carries a
                // comma into the labels joined with JoinByComma below.
                displayName = displayName.Replace(',', '‚');
                cultureChoices.Add(new KeyValuePair<string, string>(c.Name, displayName));
            }
            // The choices are ordered by their visible label in the current culture, ignoring
            // case, not by culture name.
            cultureChoices.Sort(delegate(KeyValuePair<string, string> a, KeyValuePair<string, string> b)
            {
                return string.Compare(a.Value, b.Value, StringComparison.CurrentCultureIgnoreCase);
            });
            // The values and labels are split into parallel lists, so position i in each refers to
            // the same culture.
            List<string> choiceValues = new List<string>();
            List<string> choiceLabels = new List<string>();
            foreach (KeyValuePair<string, string> entry in cultureChoices)
            {
                choiceValues.Add(entry.Key);
                choiceLabels.Add(entry.Value);
            }

            // Every culture is both a listed and an available choice. The values hold culture
            // names and the labels hold display text, matched by position.
            ChoiceViewSpec cultureNameChoice = new ChoiceViewSpec{ Name = "CultureName", Choices = choiceValues.JoinByComma(), AvailableChoices = choiceValues.JoinByComma(), ChoiceLabels = choiceLabels.JoinByComma()};
            // This spec is updated from its path before it joins the group, unlike the currency
            // fields, which GetViewSpecForPath creates directly inside the group.
            aid.UpdateViewSpecForPath("CultureName", cultureNameChoice, context);
            currencyGroup.Add(cultureNameChoice);
            aid.GetViewSpecForPath("Currency Symbol", currencyGroup, true, context);
            aid.GetViewSpecForPath("Currency Decimal Separator", currencyGroup, true, context);
            aid.GetViewSpecForPath("Currency Group Separator", currencyGroup, true, context);

            EditorAnalyzerViewSpec analyzer = new EditorAnalyzerViewSpec();
            // The analyzer is initialized against the finished target, and synchronization is
            // turned on last, once every page and field exists.
            aid.InitializeAnalyzer(analyzer, target, context);
            aid.KeepSynchronized(true, context);
        }
    }
}
