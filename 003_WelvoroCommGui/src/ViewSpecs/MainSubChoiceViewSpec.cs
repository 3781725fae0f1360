/*
 * A radio-button panel for picking a main choice and one of its sub-choices, held as the index
 * pair MainIndex and SubIndex. buildSpec parses ChoiceData into a four-column grid with a heading.
 * Each main option gets a radio in one row and its sub-option radios stacked in the row below.
 * Every radio is also kept by name in m_radios. A click comes back through HandleCommandEvent,
 * which reads the indices from the radio's name, re-checks the matching pair through refreshRadios
 * and raises ValueChanged. Data, state and proxy values go in and out as the same two integers,
 * either as a list or as "main,sub" text.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;

using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.ViewSpecs {
    /// <summary>
    /// Its proxy value is a two-element List&lt;int&gt; of main index then sub index.
    /// </summary>
    public class MainSubChoiceViewSpec : AtomViewSpec<List<int>> {
        public MainSubChoiceViewSpec() : base() {
            m_type = Welvoro.Comm.Gui.Interfaces.ControlTypes.Panel;
            m_mainIndex = 0;
            m_subIndex = 0;
            m_choiceData = string.Empty;
            // Keyed by radio Name ("Main_k" or "Sub_k.j"), holding both main and sub radios, so
            // refreshRadios can find the pair to check by building those names.
            m_radios = new Dictionary<string, RadioButtonViewSpec>();
            m_labels = new List<Welvoro.Comm.Gui.Interfaces.IViewSpec>();
            m_type = Welvoro.Comm.Gui.Interfaces.ControlTypes.Panel;
            m_childGuids = new List<string>();
        }

        /// <summary>
        /// When the first data item is an IntegerListComm, its first two atoms become MainIndex and
        /// SubIndex; a setup-aid item or empty data leaves the indices as they are. The radios are
        /// redrawn from the indices in every case.
        /// </summary>
        protected override void refreshValues(ICommContext context){

            var data = GetData(context);

            if (data.Count > 0 && data[0] is Welvoro.Comm.Gui.Interfaces.IGuiSetupAid){
                var aid = (Welvoro.Comm.Gui.Interfaces.IGuiSetupAid)data[0];
            }
            else if (data.Count > 0 && data[0] is IntegerListComm ){
                var list = (IntegerListComm)data[0];
                MainIndex = list.Atoms[0].Value;
                SubIndex = list.Atoms[1].Value;
            }

            // Events are detached around the radio reset, the same order HandleCommandEvent uses,
            // so the programmatic Checked changes are made with handlers off.
            DetachEvents(context, true);
            refreshRadios(context);
            AttachEvents(context, true);
        }

        protected override void applyValues(ICommContext context){
            base.applyValues(context);
            // Marks this spec as the context's current node once the base class has applied its
            // values.
            context.CurrentNode = this;
            var data = GetData(context);
            if (data.Count > 0 && data[0] is Welvoro.Comm.Gui.Interfaces.IGuiSetupAid){
                var aid = (Welvoro.Comm.Gui.Interfaces.IGuiSetupAid)data[0];
                
            }else if (data.Count > 0 && data[0] is IntegerListComm){
                var list = (IntegerListComm)data[0];
            }
        }

        /// <summary>
        /// Publishes the selection as "main,sub" under ValueChanged plus the two separate integers.
        /// The source id is this GUID, or "GUID,BuddyId" when a buddy is set. fireEvent is passed
        /// on to FireEvent unchanged.
        /// </summary>
        public override void FireValueChanged(bool fireEvent = false){
            var d = new Dictionary<string, object>();
            d["ValueChanged"] = string.Format("{0},{1}", MainIndex, SubIndex);
            d["MainIndex"] = this.MainIndex;
            d["SubIndex"] = this.SubIndex;
            var gid = this.GUID;
            if (string.IsNullOrEmpty(BuddyId) == false){
                gid += "," + BuddyId;
            }
            var args = new Welvoro.Comm.Commands.CommandEventArgs("ValueChanged", gid, CurrentContext, d);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Rebuilds all children from ChoiceDataStructured. Both m_labels and m_radios are cleared
        /// first, so repeated builds do not keep stale radios.
        /// </summary>
        protected override void buildSpec(ICommContext context){
            m_labels.Clear();
            var data = GetData(context);
            m_radios.Clear();
            
            var sdata = this.ChoiceDataStructured;
            var nm = sdata.Count;

            var grid = new GridLayoutViewSpec();
            grid.Name = "ChoiceLayout";
            // Four absolute 25-wide columns: a spacer, main radios from column 1, sub radios from
            // column 2, and a trailing spacer.
            grid.NumCols = 4;
            grid.Height = -1;
            this.Add(grid);

            var col1 = new ColumnViewSpec();
            col1.Name = "Spacer";
            col1.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            col1.ColumnSize = 25;
            grid.Add(col1);

            var col2 = new ColumnViewSpec();
            col2.Name = "Main";
            col2.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            col2.ColumnSize = 25;
            grid.Add(col2);

            var col2a = new ColumnViewSpec();
            col2a.Name = "Sub";
            col2a.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            col2a.ColumnSize = 25;
            grid.Add(col2a);

            var col3 = new ColumnViewSpec();
            col3.Name = "Spacer2";
            col3.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            col3.ColumnSize = 25;
            grid.Add(col3);


            var rowH = new RowViewSpec();
            rowH.Name = "Row_Header";
            rowH.RowType = RowSizeType.Absolute;
            rowH.RowSize = 30;
            grid.Add(rowH);

            // Row 0 is the header, and each choice adds two rows. The first holds the main radio.
            // The second holds its subs, sized 31 per sub item, so three subs give 93.
            int nRow = 1;
            foreach(var pair in sdata){
                var row1 = new RowViewSpec();
                row1.Name = "Row_A" + nRow++;
                row1.RowType = RowSizeType.Absolute;
                row1.RowSize = 30;
                grid.Add(row1);

                var row1a = new RowViewSpec();
                row1a.Name = "Row_A" + nRow++;
                row1a.RowType = RowSizeType.Absolute;
                row1a.RowSize = 31 * pair.Second.Count;
                grid.Add(row1a);
            }

            var rowC = new RowViewSpec();
            rowC.Name = "Row_C" + nRow++;
            rowC.RowType = RowSizeType.Absolute;
            rowC.RowSize = 30;
            grid.Add(rowC);

            // Total rows are 2n+2 for n choices: header, two per choice and the final row. With
            // two choices, nRow ends at 6.
            grid.NumRows = nRow;

            var headingLabel = new LabelViewSpec();
            headingLabel.Name = "HeadingLabel";
            headingLabel.Label = this.Label;
            headingLabel.DataPath = "";
            headingLabel.BuddyId = this.GUID;
            m_labels.Add(headingLabel);

            var cell1 = new GridCellViewSpec();
            cell1.Name = "CellInfo";
            cell1.Row = 0;
            cell1.Column = 0;
            cell1.ColumnSpan = 4;
            headingLabel.Add(cell1);

            grid.Add(headingLabel);

            // m walks the grid rows in step with the row specs above: choice k puts its main radio
            // in row 2k+1 and its sub layout in row 2k+2.
            int m = 1;
            int k = 0;
            foreach(var pair in sdata){
                var radio = new RadioButtonViewSpec();
                radio.Name = string.Format("Main_{0}", k);
                radio.Label = pair.First;
                radio.DataPath = "";
                // Tag and the "Main_k" name both carry the main index; HandleCommandEvent parses
                // the name, not the Tag.
                radio.Tag = k;
                radio.BuddyId = this.GUID;
                // Even k gets a bottom padding of 3 and odd k gets 0. The top padding grows by 3
                // per choice, so k=2 gets 6.
                radio.TopPadding = 3 * k;
                radio.BottomPadding = 3 * ((k+1) % 2);
                // The first main radio and its first sub start checked, matching the constructor's
                // default indices of 0 and 0.
                if (k == 0){
                    radio.Checked = true;
                }
                grid.Add(radio);
                m_radios[radio.Name] = radio;
                // m_childGuids gets only the main radios' GUIDs; sub radios are not added.
                m_childGuids.Add(radio.GUID);
                m_labels.Add(radio);

                var cellRadio = new GridCellViewSpec();
                cellRadio.Name = "CellInfo";
                cellRadio.Row = m++;
                cellRadio.Column = 1;
                cellRadio.ColumnSpan = 3;
                radio.Add(cellRadio);

                var layout = new VerticalLayoutViewSpec();
                layout.IgnoreLabels = true;
                layout.Alignment = Welvoro.Comm.Specs.AlignmentTypes.Default;
                layout.BottomPadding = layout.TopPadding = 1;
                layout.Name = string.Format("Radio_{0}", k);
                layout.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockTop;
                layout.TopPadding = 2 * k;
                layout.BottomPadding = 2 * ((k+1)%2);
                grid.Add(layout);

                var cellLayout = new GridCellViewSpec();
                cellLayout.Name = "CellInfo";
                cellLayout.Row = m++;
                cellLayout.Column = 2;
                cellLayout.ColumnSpan = 2;
                layout.Add(cellLayout);

                int j = 0;
                foreach(var item in pair.Second){
                    var subRadio = new RadioButtonViewSpec();
                    subRadio.Name = string.Format("Sub_{0}.{1}", k, j);
                    subRadio.Label = item;
                    // DataPath is set to the owning main radio's GUID.
                    subRadio.DataPath = radio.GUID;
                    subRadio.BuddyId = this.GUID;
                    if (k == 0 && j == 0){
                        subRadio.Checked = true;
                    }
                    // j is incremented here, before the paddings are computed. So the first sub
                    // (j=0) gets top 4 and bottom 0, and the second gets top 8 and bottom 4.
                    subRadio.Tag = j++;
                    subRadio.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
                    subRadio.Alignment = Welvoro.Comm.Specs.AlignmentTypes.LeftMiddle;
                    subRadio.TopPadding = 4 * j;
                    subRadio.BottomPadding = 4 * ((j+1) % 2);
                    m_labels.Add(subRadio);

                    layout.Add(subRadio);
                    m_radios[subRadio.Name] = subRadio;
                }

                ++k;

            }

            // An unlabeled filler takes the last row, 2n+1, in the sub columns.
            var emptyLabel = new LabelViewSpec();
            var cell2 = new GridCellViewSpec();
            cell2.Name = "CellInfo";
            cell2.Row = m++;
            cell2.Column = 2;
            cell2.ColumnSpan = 2;
            emptyLabel.Add(cell2);

            grid.Add(emptyLabel);
        }

        /// <summary>
        /// Only a checking event from one of this panel's own radios counts: BuddyId must equal
        /// this GUID and Checked must be true. Unchecking events fall through to the ValueChanged
        /// branch test.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args){
            if (sender is RadioButtonViewSpec && ((RadioButtonViewSpec)sender).BuddyId == this.GUID && 
                    args.Data.ContainsKey("Checked") && (bool)args.Data["Checked"]){
                var spec = (RadioButtonViewSpec)sender;
                int main = 0;
                int sub = 0;
                // "Main_3" gives main 3 and resets sub to 0. "Sub_1.2" has its "Sub_" prefix
                // removed and the rest split on "." to give main 1, sub 2. A name that does not
                // parse as integers makes int.Parse throw.
                if (spec.Name.StartsWith("Main_")){
                    main = int.Parse(spec.Name.Substring(5));
                    sub = 0;
                }else{
                    var z = StringUtilities.SplitByString(spec.Name.Substring(4), ".");
                    main = int.Parse(z[0]);
                    sub = int.Parse(z[1]);
                }
                this.MainIndex = main;
                this.SubIndex = sub;
                DetachEvents(args.Context, true);
                refreshRadios(args.Context);
                AttachEvents(args.Context, true);
                FireValueChanged(fireEvent: true);
                return;
            }else if (args.CommandName == "ValueChanged" && sender == this){
                var data = GetData(args.Context);
                if (this.ControlProxy is Welvoro.Comm.Gui.Interfaces.IValue && data.Count > 0 && (data[0] is Welvoro.Comm.Gui.Interfaces.IGuiSetupAid) == false){
                    ApplyValues(args.Context, false);
                }
            }

        }

        /// <summary>
        /// Checks exactly two radios, "Main_{MainIndex}" and "Sub_{MainIndex}.{SubIndex}", and
        /// unchecks all others. Indices with no matching name leave every radio unchecked.
        /// </summary>
        private void refreshRadios(ICommContext context){
            var main = string.Format("Main_{0}", MainIndex);
            var sub = string.Format("Sub_{0}.{1}", MainIndex, SubIndex);
            foreach(var key in m_radios.Keys){
                var radio = m_radios[key];
                if (radio.ControlProxy != null){
                    // The proxy's HasSetChecked flag is cleared before Checked is assigned.
                    radio.ControlProxy.HasSetChecked = false;
                }
                radio.Checked = key == main || key == sub;
                radio.MinimalReset(context, true);
            }
            // A second pass refreshes the radios only after every Checked flag has been set in the
            // first pass.
            foreach(var v in m_radios.Keys){
                m_radios[v].RefreshValues(context, true);
            }
        }

        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Integer), System.ComponentModel.Category("MainSubChoiceViewSpec"), System.ComponentModel.Description("")]
        public virtual int MainIndex{
            get{
                return m_mainIndex;
            }
            set{
                m_mainIndex = value;
            }
        }

        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Integer), System.ComponentModel.Category("MainSubChoiceViewSpec"), System.ComponentModel.Description("")]
        public virtual int SubIndex{
            get{
                return m_subIndex;
            }
            set{
                m_subIndex = value;
            }
        }

        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Text), System.ComponentModel.Category("MainSubChoiceViewSpec"), System.ComponentModel.Description("")]
        public virtual string ChoiceData{
            get{
                return m_choiceData;
            }
            set{
                m_choiceData = value;
            }
        }

        /// <summary>
        /// Parses ChoiceData as groups split on '|', each group a comma list whose first item is
        /// the main label and the rest its subs. "A,a1,a2|B,b1" gives (A,[a1,a2]) and (B,[b1]).
        /// Empty or null ChoiceData gives an empty list.
        /// </summary>
        public virtual List<CBPair<string,List<string>>> ChoiceDataStructured{
            get{
                var ret = new List<CBPair<string,List<string>>>();
                if (string.IsNullOrEmpty(this.ChoiceData) == false){
                    var parts = StringUtilities.SplitByChar(this.ChoiceData, '|');
                    foreach(var part in parts){
                        var subParts = new List<string>();
                        int i = 0;
                        string head = string.Empty;
                        foreach(var item in StringUtilities.SplitByComma(part)){
                            if (i++ == 0){
                                head = item;
                            }else{
                                subParts.Add(item);
                            }
                        }
                        ret.Add(new CBPair<string,List<string>>(head, subParts));
                    }
                }
                return ret;
            }
            // Serializes the structure back in the same comma and pipe format, writing the field
            // directly rather than through the ChoiceData setter.
            set{
                var c = new List<string>();
                foreach(var part in value){
                    var f = new List<string>();
                    f.Add(part.First);
                    f.AddRange(part.Second);
                    c.Add(StringUtilities.JoinByComma(f));
                }
                this.m_choiceData = StringUtilities.JoinByString(c, "|");
            }
        }

        public override object ProxyRawValue{
            get{
                return this.ProxyValue;
            }
            set{
                // Accepts a List<int> or "main,sub" text; values of any other type are ignored.
                if (value is List<int>){
                    this.ProxyValue = (List<int>)value;
                }else if (value is string){
                    this.ProxyStringValue = (string)value;
                }
            }
        }

        public override string ProxyStringValue{
            get{
                return string.Format("{0},{1}", this.MainIndex, this.SubIndex);
            }
            set{
                // Only text with exactly two comma parts is applied, so "2,1" sets main 2 and sub
                // 1. A non-numeric part makes int.Parse throw.
                var parts = StringUtilities.SplitByComma(value);
                if (parts.Count == 2){
                    this.MainIndex = int.Parse(parts[0]);
                    this.SubIndex = int.Parse(parts[1]);
                }
            }
        }

        public override List<int> ProxyValue{
            get{
                return new List<int>(){this.MainIndex, this.SubIndex};
            }
            set{
                // A null list, or one whose count is not 2, leaves both indices unchanged.
                if (value != null && value.Count == 2){
                    this.MainIndex = value[0];
                    this.SubIndex = value[1];
                }
            }
        }

        public override void FireChecked(bool fireEvent = false){

        }

        private int m_mainIndex;
        private int m_subIndex;
        private string m_choiceData;
        private Dictionary<string, RadioButtonViewSpec> m_radios;
        private List<string> m_childGuids;
        private List<Welvoro.Comm.Gui.Interfaces.IViewSpec> m_labels;
    }
}
