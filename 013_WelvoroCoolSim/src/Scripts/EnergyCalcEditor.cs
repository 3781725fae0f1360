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
    [CompiledScript("EnergyCalcEditor")]
    public class EnergyCalcEditor : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // Runs only when building a view spec and the target is an EditorViewSpec. The target
            // is not checked unless the action matches.
            bool fail = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");

            if (!(Equals(ruleAction, "BuildSpec")))
                fail = true;

            dynamic target = context.GetObject("Target");
            if ((fail==false) && (!(CommFactory.IsOfType(target.GetType(), "EditorViewSpec")))){ fail = true; }
            return (fail == false);
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid sa = ((IGuiSetupAid)target.GetGuiAid());

            dynamic fs = sa.GetFrontCopy(context);

            // Only energy results get this editor. Any other front copy returns before the label
            // or any group is added.
            if (!(CommFactory.IsOfType(fs.GetType(), "EnergyResultsComm"))) 
            { 
                // no changes made to fs at all.
                return;
            }

            target.Label = "Energy Calculation";

            List<CultureInfoForEnergy> cultures = fs.GetCultureInformation(context);

            sa.AddLabel("Measured Cooling Power", "Measured cooling power");
            sa.AddLabel("Measured Fan Power", "Measured fan power");
            // Other power has two separate paths with the same label, one in each group, so it
            // shows in whichever group is visible.
            sa.AddLabel("Yes Measured Other Power", "Other power in the room");
            sa.AddLabel("No Measured Other Power", "Other power in the room");
            sa.AddLabel("Cooling Type", "COP");
            sa.AddLabel("Total Fan Power", "Fan power");
            sa.AddLabel("CultureName", "Format like");
            sa.AddLabel("Currency Symbol", "Symbol");
            sa.AddLabel("Currency Decimal Separator", "Decimal separator");
            sa.AddLabel("Currency Group Separator", "Thousands separator");
            sa.AddLabel("Cost Of Electricity", "Electricity price");
            sa.AddLabel("YesRadio", "Use measured power");
            sa.AddLabel("NoRadio", "Estimate from a COP");
            // The two radio flags live only in the temporary store, not on the results item. They
            // start with "Use measured power" selected.
            BoolComm yesRadio = new BoolComm(true);
            yesRadio.Name = "YesRadio";
            sa.AddToTemp(yesRadio, context);
            BoolComm noRadio = new BoolComm(false);
            noRadio.Name = "NoRadio";
            sa.AddToTemp(noRadio, context);

            EditorGroupViewSpec gv = new EditorGroupViewSpec()
            {
                Name = "General", Label = "General", ScrollType = ScrollTypes.Both
            };
            
            target.Add(gv);

            VerticalLayoutViewSpec vl = new VerticalLayoutViewSpec { Name = "EnergyGeneralLayout" };
            gv.Add(vl);
            vl.Add(new NoteViewSpec
            {
                Name = "EnergyNote",
                Kind = "Info",
                Heading = "Used in the report's energy section",
                Label = "The report works out COP, PUE, DCIE, facility power and a yearly electricity cost from the simulated heat load and these values. A COP of 0 leaves COP, PUE and DCIE as N/A."
            });
            LineGroupViewSpec ums = new LineGroupViewSpec { Name = "UseMeasuredValues", Label = "Cooling power", ShowBorder = true};
            vl.Add(ums);
            GridLayoutViewSpec gl = new GridLayoutViewSpec(){Name="Energy Type", Height = -1, NumRows = 1, NumCols = 2};
            ums.Add(gl);
            gl.Add(new ColumnViewSpec() { Name = "Column 1", ColumnType = Comm.Base.ColumnSizeType.Percent, ColumnSize = 50 });
            gl.Add(new ColumnViewSpec() { Name = "Column 2", ColumnType = Comm.Base.ColumnSizeType.Percent, ColumnSize = 50 });
            RadioButtonViewSpec nrv = new RadioButtonViewSpec() { Name = "NoRadio", TopPadding = 0 };
            gl.Add(nrv);
            nrv.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 0});
            // Each radio is bound through its path name, which must match the BoolComm names and
            // labels added above.
            sa.UpdateViewSpecForPath("NoRadio", nrv, context);
            RadioButtonViewSpec yrv = new RadioButtonViewSpec() { Name = "YesRadio", TopPadding = 0};
            gl.Add(yrv);
            yrv.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 1 });
            sa.UpdateViewSpecForPath("YesRadio", yrv, context);

            // Fields for the COP estimate. Their group name is prefixed "No", like the "NoRadio"
            // flag.
            LineGroupViewSpec onum = new LineGroupViewSpec { Name = "NoOnUseMeasured", Label = "", ShowBorder = false};
            ums.Add(onum);
            sa.UpdateContainerViewSpec(onum, context);
            sa.GetViewSpecForPath("Cooling Type", onum, true, context);
            sa.GetViewSpecForPath("Total Fan Power", onum, true, context);
            sa.GetViewSpecForPath("No Measured Other Power", onum, true, context);

            // Fields for measured power, prefixed "Yes" to match "YesRadio".
            LineGroupViewSpec oum = new LineGroupViewSpec { Name = "YesOnUseMeasured", Label = "", ShowBorder = false};
            ums.Add(oum);
            sa.UpdateContainerViewSpec(oum, context);
            sa.GetViewSpecForPath("Measured Cooling Power", oum, true, context);
            sa.GetViewSpecForPath("Measured Fan Power", oum, true, context);
            sa.GetViewSpecForPath("Yes Measured Other Power", oum, true, context);

            LineGroupViewSpec cost = new LineGroupViewSpec { Name = "CostGroup", Label = "Cost", ShowBorder = true};
            vl.Add(cost);
            sa.GetViewSpecForPath("Cost Of Electricity", cost, true, context);

            EditorGroupViewSpec cv = new EditorGroupViewSpec()
            {
                Name = "Culture", Label = "Currency", ScrollType = ScrollTypes.Both
            };
            target.Add(cv);
            VerticalLayoutViewSpec cvl = new VerticalLayoutViewSpec(){Name="GeneralVertLayout"};
            cv.Add(cvl);
            LineGroupViewSpec env = new LineGroupViewSpec { Name = "Currency", Label = "How the report writes costs", ShowBorder = true };
            cvl.Add(env);

            // Each culture becomes a pair of name and display text, so sorting by label keeps
            // every value with its own label.
            List<KeyValuePair<string, string>> cultureChoices = new List<KeyValuePair<string, string>>();
            foreach (CultureInfoForEnergy c in cultures)
            {
                // GetCultureInfo throws CultureNotFoundException for a name the runtime does not
                // know, so one bad entry from GetCultureInformation stops the whole editor build.
                CultureInfo ic = CultureInfo.GetCultureInfo(c.Name);
                // Where the display and native names match, the name is shown once rather than as
                // "X — X".
                string disp = (ic.DisplayName == ic.NativeName) ? ic.DisplayName : ic.DisplayName + " — " + ic.NativeName;
                // Display names are joined with commas into the choice lists below, so any comma
                // inside a name would split one entry into two. Each one is swapped for a
                // look-alike low quotation mark so values and labels stay the same length and in
                // step.
                disp = disp.Replace(',', '‚');
                cultureChoices.Add(new KeyValuePair<string, string>(c.Name, disp));
            }
            cultureChoices.Sort(delegate(KeyValuePair<string, string> a, KeyValuePair<string, string> b)
            {
                // Sorted by the text the user sees, under the current UI culture and ignoring
                // case, so the list reads alphabetically in the user's language.
                return string.Compare(a.Value, b.Value, StringComparison.CurrentCultureIgnoreCase);
            });
            // Values and labels are split only after sorting, so index n of both lists always
            // refers to the same culture.
            List<string> choiceValues = new List<string>();
            List<string> choiceLabels = new List<string>();
            foreach (KeyValuePair<string, string> en in cultureChoices)
            {
                choiceValues.Add(en.Key);
                choiceLabels.Add(en.Value);
            }

            // Every known culture is both the full choice set and the available set, so none is
            // hidden or greyed out.
            ChoiceViewSpec cvs = new ChoiceViewSpec{ Name = "CultureName", Choices = choiceValues.JoinByComma(), AvailableChoices = choiceValues.JoinByComma(), ChoiceLabels = choiceLabels.JoinByComma()};
            sa.UpdateViewSpecForPath("CultureName", cvs, context);
            env.Add(cvs);
            sa.GetViewSpecForPath("Currency Symbol", env, true, context);
            sa.GetViewSpecForPath("Currency Decimal Separator", env, true, context);
            sa.GetViewSpecForPath("Currency Group Separator", env, true, context);

            EditorAnalyzerViewSpec ea = new EditorAnalyzerViewSpec();
            // The analyzer and synchronisation are set up last, after every group and field has
            // been added to the target.
            sa.InitializeAnalyzer(ea, target, context);
            sa.KeepSynchronized(true, context);
        }
    }
}
