/*
 * Stacks the children of a grid-based view in one column, one child per table row, and wraps each
 * labelled child in a two-column inner table that holds the caption and the control. AddControl
 * appends a row and chooses its RowStyle from the parent and child heights. It records row indexes
 * in m_rowStyleMap and m_editorRows so that updateRowStyles can reapply those heights after it
 * rebuilds every row style. When EditorLayout applies, a separate compact path sets margins, row
 * heights and caption behaviour. Inner tables are suspended when created and resumed in DoLayout,
 * and Refresh copies child labels into the captions held in m_labelMap.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
namespace Welvoro.Comm.Gui.WinProxy {	// namespace start

    public class VerticalLayoutWinProxy : GridLayoutWinProxy {
        /// <summary>
        /// Width of the caption column when the view spec's MaximumLabelWidth is negative.
        /// </summary>
        private const int DEFAULT_LABEL_WIDTH  = 150;

        /// <summary>
        /// Maps each wrapped control to its caption so Refresh can rewrite the caption text; it is
        /// cleared by initializeControls.
        /// </summary>
        Dictionary<Control, Control> m_labelMap;
        /// <summary>
        /// Row index of each child whose own height updateRowStyles must reapply; it is filled only
        /// when the parent height is negative and the child height is zero or more.
        /// </summary>
        Dictionary<Interfaces.IControlProxy,int> m_rowStyleMap;
        /// <summary>
        /// Inner label tables created by AddControl, each left with its layout suspended until
        /// DoLayout resumes it; initializeControls does not clear this list.
        /// </summary>
        protected List<TableLayoutPanel> m_internalOnes;
        /// <summary>
        /// Pairs of a row index, taken as RowCountEx-1 at add time, and the child proxy;
        /// DestroyElement clears it.
        /// </summary>
        List<CBPair<int,Interfaces.IControlProxy> > m_addedChildren;
        /// <summary>
        /// Row index of each child added under the editor layout, so updateRowStyles can restore
        /// editorRowStyle after it rebuilds the rows.
        /// </summary>
        Dictionary<Interfaces.IControlProxy,int> m_editorRows;

        public override bool CanHaveLabel {get{return false;} }
        public override bool HasVisible {get{return true;} }

        public override bool HasEnabled {get{return true;} }

        public override bool HasExpanded {get{return false;} }

        public override bool HasChecked {get{return false;} }

        public override bool HasSelected {get{return false;} }

        public override bool HasTextFont {get{return true;}}

		public override bool HasTextColor {get{return true;}}
        

        public VerticalLayoutWinProxy() {
            m_addedChildren = new List<CBPair<int, Interfaces.IControlProxy> >();
            m_labelMap = new Dictionary<Control, Control>();
            m_rowStyleMap = new Dictionary<Interfaces.IControlProxy, int>();
            m_internalOnes=new List<TableLayoutPanel>();
            m_editorRows = new Dictionary<Interfaces.IControlProxy, int>();
        }

        protected override void constructControls() {
            base.constructControls();
        }

        protected override void initializeControls() {
            m_labelMap.Clear();
            m_rowStyleMap.Clear();

            // m_container must be a TableLayoutPanel here, or the cast throws.
            var table = (TableLayoutPanel)m_container;
            

            base.initializeControls();
            // Scrolling layouts add 15 px on the right of both padding and margin as room for the
            // scroll bar, e.g. Padding(1,1,16,1); non-scrolling layouts are forced to one
            // auto-sized column.
            var scrollBarWidth=ViewSpec.ScrollType!=ScrollTypes.None?15:0;
            if(ViewSpec.ScrollType!=ScrollTypes.None) {
                table.AutoSizeMode=System.Windows.Forms.AutoSizeMode.GrowAndShrink;
                table.AutoScroll=true;
                table.GrowStyle=TableLayoutPanelGrowStyle.AddRows;
                table.Padding=new System.Windows.Forms.Padding(1,1,1+scrollBarWidth,1);
                table.Margin=new System.Windows.Forms.Padding(1,1,1+scrollBarWidth,1);
            }
            else {
                table.AutoSizeMode=System.Windows.Forms.AutoSizeMode.GrowAndShrink;
                table.ColumnCount=1;
                table.AutoSize=true;
                table.AutoScroll=false;
                table.GrowStyle=TableLayoutPanelGrowStyle.AddRows;

            }
            // Editor version: every layout inherits zero padding/margin, and
            // the root layout keeps an inset window margin.
            m_editorRows.Clear();
            if(EditorLayout.Applies(ViewSpec)) {
                table.Margin = Padding.Empty;
                table.Padding = Padding.Empty;
                // The root editor layout turns scrolling off and replaces the zero padding set
                // just above with the inset from rootPadding.
                if(EditorLayout.IsRoot(ViewSpec)) {
                    table.AutoScroll = false;
                    table.Padding = rootPadding(table);
                }
            }

        }

        /// <summary>
        /// Gives a DPI-scaled inset of 16 px on the left, right and bottom and 12 px on top, each
        /// converted through DpiUnits.Px for this control.
        /// </summary>
        protected static Padding rootPadding(Control control) {
            int inset = DpiUnits.Px(control, 16);
            return new Padding(inset, DpiUnits.Px(control, 12), inset, inset);
        }

        
        /// <summary>
        /// Puts one child into row currNumRows. It first grows the row count and sets the row
        /// style, then adjusts buttons, and finally either wraps the label and control in an inner
        /// table or places the control alone. A null control adds nothing and leaves the table
        /// unchanged.
        /// </summary>
        public override void AddControl(Interfaces.IControlProxy child,System.Windows.Forms.Control label,System.Windows.Forms.Control control) {
            if(control==null) {
                return;
            }
            var viewSpec=(VerticalLayoutViewSpec)ViewSpec;
            var table = Table;
            bool editor = EditorLayout.Applies(ViewSpec);
            // A table with at most one column is reset to exactly one column at 100% width; wider
            // tables keep their columns.
            if(table.ColumnCount <= 1) {
                table.ColumnCount = 1;
                table.ColumnStyles.Clear();
                table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            }

            // currNumRows is the new row's index. With AutoKeepLastRowToFill it is at least 1
            // because the last row is the filler: RowCountEx 0 gives currNumRows 1 and RowCountEx
            // 2, row 1 becomes the 100% filler, and the child goes into row 0 after the decrement.
            // The next add writes over the old filler row.
            int currNumRows=Math.Max(viewSpec.AutoKeepLastRowToFill?1:0,table.RowCountEx);
            // With fixed rows the count is pinned to NumRows and is not grown for each child.
            if(viewSpec.RowsAreFixed) {
                if(table.RowCountEx!=viewSpec.NumRows) { 
                    table.RowCountEx=viewSpec.NumRows;
                }
            }
            else {
                table.RowCountEx=currNumRows+1;
            }
            // Rows added here default to AutoSize, and RowStyles ends with at least RowCountEx+1
            // entries.
            while(table.RowStyles.Count<=table.RowCountEx) {
                table.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            }
            if(viewSpec.AutoKeepLastRowToFill) {
                table.RowStyles[currNumRows]=new RowStyle(SizeType.Percent,100);
                currNumRows--;
            }
            // Editor row heights follow the editor style.
            if(editor) {
                // Recorded so that updateRowStyles can restore this editor height after a rebuild.
                m_editorRows[child] = currNumRows;
                table.RowStyles[currNumRows]=editorRowStyle(child.ViewSpec);
            }
            else {
                // Non-editor rows: a positive child height becomes an absolute row when the parent
                // height is nonzero, and a zero-height child in a negative-height parent gets a
                // collapsed row of 0.
                if(viewSpec.Height!=0 && child.ViewSpec.Height>0) {
                    table.RowStyles[currNumRows]= new RowStyle(SizeType.Absolute,child.ViewSpec.Height);
                }
                else if(viewSpec.Height<0 && child.ViewSpec.Height==0) {
                    table.RowStyles[currNumRows]= new RowStyle(SizeType.Absolute,0);
                }
                // updateRowStyles reapplies the child's own row height after a relayout.
                if(viewSpec.Height<0 && child.ViewSpec.Height>=0) {
                    m_rowStyleMap[child] = currNumRows;
                }
                // The style chosen above lasts only when the parent height is negative, and then
                // the child's control also takes the table's current height. A positive parent
                // height resets the row to AutoSize and a zero parent height resets it to Percent
                // 100. For example, parent 50 with child 30 ends as AutoSize, while parent -1 with
                // child 30 ends as Absolute 30.
                if(viewSpec.Height<0) {
                    if(child.RawControl is Control) {
                        ((Control)child.RawControl).Height=table.Height;
                    }
                }
                else if(viewSpec.Height>0) {
                    table.RowStyles[currNumRows]= new RowStyle(SizeType.AutoSize);
                }
                else {
                    table.RowStyles[currNumRows]= new RowStyle(SizeType.Percent,100);
                }
            }
            // Non-button controls span one column. Buttons span two unless the editor layout
            // applies.
            var colSpan=1;
            if (control is ButtonBase) {
                var button=(ButtonBase)control;
                // Push buttons, and any button whose child height is -1, get sized here. A height
                // of -1 gives a fixed 25 px non-autosized button; otherwise the child height
                // becomes the MaximumSize height.
                if (button is Button || child.ViewSpec.Height==-1) {
                    if(child.ViewSpec.Height==-1) {
                        button.AutoSize=false;
                        button.Height=25;
                    }
                    else {
                        button.MaximumSize=new System.Drawing.Size(button.MaximumSize.Width,child.ViewSpec.Height);
                    }
                    // The 2 px button margin applies only when all four margins of the layout spec
                    // are -1.
                    if(viewSpec.TopMargin==-1 && viewSpec.BottomMargin==-1 && viewSpec.LeftMargin==-1 && viewSpec.RightMargin==-1) {
                        button.Margin=new Padding(2,2,2,2);
                    }
                }
                // Check boxes dock to the top with text, image and box aligned top-left and size
                // to their content; radio buttons fill their cell with centred text.
                if(control is CheckBox) {
                    var check=(CheckBox)control;
                    check.Dock=System.Windows.Forms.DockStyle.Top;
                    button.TextAlign=System.Drawing.ContentAlignment.TopLeft;
                    button.ImageAlign=System.Drawing.ContentAlignment.TopLeft;
                    check.CheckAlign=System.Drawing.ContentAlignment.TopLeft;
                    check.Margin=new Padding(1,1,1,1);
                    check.AutoSize=true;
                }
                else if (control is RadioButton) {
                    button.AutoSize=true;
                    button.Dock=DockStyle.Fill;
                    button.TextAlign=System.Drawing.ContentAlignment.MiddleCenter;
                }

                colSpan = 2;

                if(editor) {
                    EditorLayout.Button(button);
                    colSpan = 1;
                }
            }

            // Boolean children normally skip the wrapper and are placed alone; with HideLabel set
            // they are wrapped like any other labelled child.
            if(label!=null 
                    && !((GridLayoutViewSpec)ViewSpec).IgnoreLabels  
                    && (!(child.ViewSpec is BooleanViewSpec) || ((BooleanViewSpec)child.ViewSpec).HideLabel)) {
                // Layout on the inner table stays suspended until DoLayout resumes it through
                // m_internalOnes.
                var labelTable=new InternalVerticalLayoutDynamicTable();
                ControlUtilities.MonitoredSuspendLayout(labelTable);
                labelTable.Padding = new System.Windows.Forms.Padding(2,2,2,2);
                labelTable.Margin = new System.Windows.Forms.Padding(2,2,2,2);
                child.RawGroupingControl=labelTable;
                labelTable.AutoScroll=false;
                m_internalOnes.Add(labelTable);
                labelTable.AutoSizeMode=System.Windows.Forms.AutoSizeMode.GrowAndShrink;
                labelTable.RowCount=1;
                labelTable.ColumnCount=2;
                labelTable.Margin=new Padding(1,1,1,1);
                // Column 0 starts at MaximumLabelWidth, or at 150 when that is negative. Column 1
                // is the only percent column, so it takes the remaining width.
                int desiredMinLabelWidth = viewSpec.MaximumLabelWidth >=0 ? viewSpec.MaximumLabelWidth : DEFAULT_LABEL_WIDTH;

                labelTable.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute,desiredMinLabelWidth));
                labelTable.ColumnStyles.Add(new ColumnStyle(SizeType.Percent,80));
                label.Padding = new Padding(2,4,2,2);
                labelTable.Dock=DockStyle.Fill;
                // The row height is clamped into the minimum and maximum range. Example: Height 0,
                // MinimumHeight 40, no maximum gives an absolute row of 40. A height that stays
                // negative gives an AutoSize row, capped by the maximum size set below.
                if(child.ViewSpec.MaximumHeight>=0 || child.ViewSpec.MinimumHeight>=0 || child.ViewSpec.Height>0) {
                    var height = child.ViewSpec.Height;
                    if(child.ViewSpec.MaximumHeight>0) {
                        height = System.Math.Min(height,child.ViewSpec.MaximumHeight);
                    }
                    if(child.ViewSpec.MinimumHeight>0) {
                        height = System.Math.Max(height,child.ViewSpec.MinimumHeight);
                    }
                    labelTable.RowStyles.Add(height<0 ? new RowStyle(SizeType.AutoSize) : new RowStyle(SizeType.Absolute,height));
                    if(child.ViewSpec.MinimumHeight>0) {
                        labelTable.MinimumSize=new System.Drawing.Size(labelTable.MinimumSize.Width,child.ViewSpec.MinimumHeight);
                    }
                    if(child.ViewSpec.MaximumHeight>0) {
                        labelTable.MaximumSize=new System.Drawing.Size(labelTable.MaximumSize.Width,child.ViewSpec.MaximumHeight);
                    }
                }
                
                labelTable.AutoSize=true;
                // The measured text width plus 10 is clamped from both sides to
                // desiredMinLabelWidth, so the caption column ends at exactly that width; e.g. a
                // 200 px caption with a 150 width gives 150.
                var prefLabelWidth=Math.Max(desiredMinLabelWidth,Math.Min(desiredMinLabelWidth,label.CreateGraphics().MeasureString(label.Text,label.Font).Width+10));
                labelTable.ColumnStyles[0]=new ColumnStyle(SizeType.Absolute,prefLabelWidth);
                label.Dock=DockStyle.None;
                labelTable.Tag="Internal Table";
                
                labelTable.Controls.Add(label,0,0);
                labelTable.Controls.Add(control,1,0);
                // Lets Refresh find this caption from the control.
                m_labelMap[control]=label;
                // The inner table, not the control, is what goes into the parent's row
                // currNumRows.
                setControl(child,labelTable,0,1,currNumRows,1);
                if(label is Label) {
                    var l = (Label)label;
                    l.TextAlign=System.Drawing.ContentAlignment.TopLeft;
                    l.Anchor=(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                    l.AutoSize=true;
                }
                // This runs after the generic settings, so editorLabeledRow overrides the padding,
                // column widths and caption settings made above.
                if(editor) {
                    editorLabeledRow(label,control,labelTable);
                    // A hidden value must not leave an empty sized shell in
                    // the flow.
                    if(!child.ViewSpec.Visible) {
                        labelTable.Visible=false;
                    }
                }
            }
            else {
                if(editor
                        && !(control is ButtonBase)
                        && child.ViewSpec.GetCommChildren<IViewSpec>(false).Count==0) {
                    // A control without children gets compact margins instead
                    // of filling its whole row.
                    if(control is HintText) {
                        control.Margin = new Padding(0,0,0,DpiUnits.Px(control, 4));
                    }
                    else if(control is StatusBanner) {
                        control.Margin = new Padding(0,DpiUnits.Px(control, 12),0,DpiUnits.Px(control, 12));
                    }
                    else {
                        control.Margin=Padding.Empty;
                    }
                }

                // Push buttons get EditorLayout.PushButton in addition to the EditorLayout.Button
                // styling applied earlier.
                if(editor && control is Button) {
                    EditorLayout.PushButton((Button)control);
                }
                setControl(child,control,0,1,currNumRows,colSpan);
            }
            // Stores RowCountEx-1, the table's last row, which is not always currNumRows: with
            // AutoKeepLastRowToFill a child in row 0 of a two-row table is recorded as 1.
            m_addedChildren.Add(new CBPair<int, Interfaces.IControlProxy>(table.RowCountEx-1,child));
        }

        /// <summary>
        /// Chooses an editor row height. Height 0 collapses the row. A height above 34 becomes an
        /// absolute row for non-panel children and for panels that scroll; every other case is
        /// AutoSize. For example, a text child of 60 gives Absolute 60, a non-scrolling group of 60
        /// gives AutoSize, and a height of -1 gives AutoSize.
        /// </summary>
        static RowStyle editorRowStyle(IViewSpec child) {
            if(child.Height==0) {
                return new RowStyle(SizeType.Absolute,0);
            }
            // Panel-like children grow to their content unless they scroll;
            // any other larger height is kept as an absolute row height.
            bool panelLike = child is GridLayoutViewSpec || child is FlowLayoutViewSpec
                    || child is GroupViewSpec || child is TabsViewSpec;
            if(child.Height>34 && (!panelLike || child.ScrollType!=ScrollTypes.None)) {
                return new RowStyle(SizeType.Absolute,child.Height);
            }
            return new RowStyle(SizeType.AutoSize);
        }

        /// <summary>
        /// Restyles a labelled editor row: no margin, 4 px DPI-scaled padding above and below, the
        /// control column widened to 100%, and the caption made compact, ellipsised and themed.
        /// </summary>
        static void editorLabeledRow(Control label,Control control,InternalVerticalLayoutDynamicTable row) {
            int gap = DpiUnits.Px(row, 4);
            row.Margin = Padding.Empty;
            row.Padding = new Padding(0,gap,0,gap);
            row.ColumnStyles[1] = new ColumnStyle(SizeType.Percent,100);
            // Keep an explicit absolute row height above the compact height;
            // otherwise every implicit preferred size is cleared.
            bool honour = row.RowStyles.Count>0
                    && row.RowStyles[0].SizeType==SizeType.Absolute
                    && row.RowStyles[0].Height>34;
            // An AutoSize row, or an absolute row of 34 or less, is dropped together with the
            // minimum and maximum sizes that AddControl set on the row.
            if(!honour) {
                row.RowStyles.Clear();
                row.MinimumSize=System.Drawing.Size.Empty;
                row.MaximumSize=System.Drawing.Size.Empty;
            }
            control.Margin = Padding.Empty;
            if(control is ButtonBase) {
                control.MinimumSize=System.Drawing.Size.Empty;
            }
            // Editor number boxes stay field-width rather than stretching the
            // full width of a narrow panel.
            if(control is NumericUpDown) {
                control.MaximumSize=new System.Drawing.Size(DpiUnits.Px(row, 96),0);
            }
            var caption = label as Label;
            if(caption==null) {
                return;
            }
            caption.AutoSize=false;
            caption.AutoEllipsis=true;
            var dynamicLabel = caption as Welvoro.Comm.Gui.Extensions.WinFormDynamicLabel;
            if(dynamicLabel!=null) {
                dynamicLabel.FlushLeft=true;
            }
            caption.TextAlign=System.Drawing.ContentAlignment.MiddleLeft;
            caption.Margin=Padding.Empty;
            caption.Padding=new Padding(0,0,DpiUnits.Px(row, 12),0);
            caption.Height=DpiUnits.Px(row, 22);
            // With a tall row kept, the caption is pinned to the top; otherwise, with no top or
            // bottom anchor, it centres vertically in its cell.
            caption.Anchor=honour
                    ? (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right)
                    : (AnchorStyles.Left | AnchorStyles.Right);
            // The caption colour follows the control's enabled state, set once here and again on
            // every EnabledChanged.
            caption.ForeColor=control.Enabled
                    ? DaylightTheme.InkSecondary
                    : DaylightTheme.InkMuted;
            control.EnabledChanged+=(_,__) => {
                caption.ForeColor=control.Enabled
                        ? DaylightTheme.InkSecondary
                        : DaylightTheme.InkMuted;
            };
            // Recalculate the label column whenever the caption text changes.
            caption.TextChanged+=(_,__) => {
                EditorLayout.FitLabelColumn(EditorLayout.PageOf(caption));
            };
        }

        public override void AddedToParent(Interfaces.IControlProxy parent) {
            base.AddedToParent(parent);
        }

        /// <summary>
        /// Clears m_addedChildren before the base teardown; the label, row and inner-table
        /// collections are left as they are.
        /// </summary>
        public override void DestroyElement() {
            m_addedChildren.Clear();
            base.DestroyElement();
        }

        /// <summary>
        /// Resumes layout on the inner tables suspended in AddControl, turning AutoSize back on
        /// first. Each call resumes every table in m_internalOnes, not only those added since the
        /// last call.
        /// </summary>
        public override void DoLayout() {
            base.DoLayout();
            var table = (TableLayoutPanel)m_container;
            foreach(var internalTable in m_internalOnes) {
                if(!internalTable.AutoSize) {
                    internalTable.AutoSize=true;
                }
                ControlUtilities.MonitoredResumeLayout(internalTable);
            }
            if(!table.AutoSize) {
                table.AutoSize=true;
            }
        }

        /// <summary>
        /// Works only in the debug GUI layout mode: it repaints each inner table and passes them
        /// all to updateInspectionColors.
        /// </summary>
        public override void PostLayout() {
            base.PostLayout();
            if (!ViewSpec.CurrentContext.CurrentApplication.IsRunningDebugGUILayoutMode(ViewSpec.CurrentContext)) {
                return;
            }
            var list = new List<Object>();                
            foreach(var internalTable in m_internalOnes) {
                list.Add(internalTable);
                internalTable.Update();
            }
            updateInspectionColors(list);
            
        }

        /// <summary>
        /// Stacks the children's areas vertically, so heights add and the width is the largest.
        /// Children whose spec has a zero width or height are skipped, and positive spec sizes
        /// replace the measured ones. For example, areas of 100x20 and 80x30 give 100x50. The
        /// result is empty when the view is hidden or the sizable object is not a Control.
        /// </summary>
        public override System.Drawing.Rectangle GetChildrenArea() {
            var retval=new System.Drawing.Rectangle(0,0,0,0);
            if(ViewSpec.Visible && GetSizableObject() is Control) {
                System.Drawing.Rectangle childRect ;

                foreach(var child in Children) {
                    if(child == null) {
                        continue;
                    }
                    var cspec=child.ViewSpec;
                    if(cspec.Height!=0 && cspec.Width!=0) {
                        if(cspec.Height==-1 && cspec.Width==-1 && child == Children[Children.Count-1] && cspec is LabelViewSpec && String.IsNullOrEmpty(cspec.Label)) {
                            // This comes FROM a minimum size hack! Ignore for this is not a real request
                            continue;
                        }
                        
                        childRect = child.GetChildrenArea();
                        
                        // A child reporting an empty area adds nothing to the stack.
                        if(childRect.Width>0 && childRect.Height>0) {
                            if(cspec.Height>0) {
                                childRect.Height=cspec.Height;
                            }
                            if(cspec.Width>0) {
                                childRect.Width=cspec.Width;
                            }
                            if (retval.IsEmpty) {
                                retval=childRect;
                            } else {
                                retval.Height+=childRect.Height;
                                if (childRect.Width>retval.Width) {
                                    retval.Width=childRect.Width;
                                }    
                            }
                        }
                    }
                }
            }

            return retval;
        }

        /// <summary>
        /// Rebuilds every row style in three passes: first the base rows from explicit RowViewSpec
        /// children or from the row count, then the per-child heights in m_rowStyleMap, then the
        /// editor rows, so that later passes win.
        /// </summary>
        protected override void updateRowStyles() {

            var viewSpec=(GridLayoutViewSpec)ViewSpec;
            var table = Table;

            table.RowStyles.Clear();

            // If explicit row spec's are defined, jus use these
            var explicitRows=viewSpec.GetCommChildren<RowViewSpec>(false);
            if(explicitRows.Count>0) {
                var rowCount=0;
                foreach(var explicitRow in explicitRows) {
                    var height=(float)explicitRow.RowSize;
                    RowStyle rowStyle=null;
                    // Rows at or beyond NumVisibleRows collapse to 0, and a negative
                    // NumVisibleRows shows all rows; e.g. with NumVisibleRows 2, rows 2 and 3 of
                    // four become Absolute 0.
                    if(viewSpec.NumVisibleRows>=0 && rowCount>=viewSpec.NumVisibleRows) {
                        rowStyle=new RowStyle(SizeType.Absolute, 0);
                    }
                    else {
                        switch(explicitRow.RowType) {
                            case RowSizeType.Absolute:
                                rowStyle=new RowStyle(SizeType.Absolute,height);  
                                break;
                            case RowSizeType.Percent:
                                rowStyle=new RowStyle(SizeType.Percent,height);
                                break;
                            default:
                                rowStyle= new RowStyle(SizeType.AutoSize);
                                break;
                        }
                    }
                    rowCount++;
                    table.RowStyles.Add(rowStyle);
                }
            }
            else {
                // No explicit row specs defined, calculate based on widths and heights specified in contained elements
                var rowCount=Math.Max(viewSpec.NumRows,NumAddedRows);
                if(rowCount>0) {
                    table.RowCount=rowCount+ (viewSpec.AutoKeepLastRowToFill ? 1 : 0); 
                    for(var row=0;row<rowCount;row++) {
                        if(viewSpec.NumVisibleRows>=0 && row >= viewSpec.NumVisibleRows) {
                            table.RowStyles.Add(new RowStyle(SizeType.Absolute,0));
                        }
                        else {
                            table.RowStyles.Add(new RowStyle(SizeType.AutoSize));
                        }
                        
                    }
                    if(viewSpec.AutoKeepLastRowToFill) {
                        table.RowStyles.Add(new RowStyle(SizeType.Percent,100)); 
                    }
                }
            }
            // Reapplies the heights recorded in AddControl. A child with a negative height in a
            // negative-height parent now gets Percent 100 and anchors the table on all four sides,
            // which AddControl did not do.
            foreach(var child in ViewSpec.GetCommChildren<IViewSpec>(false)) {
                if(child.ControlProxy!=null && m_rowStyleMap.ContainsKey(child.ControlProxy)) {
                    var row=m_rowStyleMap[child.ControlProxy];
                    if(table.RowStyles.Count>row) {
                        if(viewSpec.Height!=0 && child.Height>0) {
                            table.RowStyles[row]= new RowStyle(SizeType.Absolute,child.Height);
                        }
                        else if(viewSpec.Height<0 && child.Height==0) {
                            table.RowStyles[row]=new RowStyle(SizeType.Absolute,0);
                        }
                        else if(viewSpec.Height<0 && child.Height<0) {
                            table.RowStyles[row]= new RowStyle(SizeType.Percent,100);
                            table.Anchor=(AnchorStyles.Top |AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
                        }

                    }
                }
            }

            // Editor rows keep their editor heights across relayout,
            // overriding the styles built above.
            foreach(var entry in m_editorRows) {
                // The index is checked because the rebuilt style list can be shorter than it was
                // when the row was recorded.
                if(entry.Value<table.RowStyles.Count && entry.Key.ViewSpec!=null) {
                    table.RowStyles[entry.Value]=editorRowStyle(entry.Key.ViewSpec);
                }
            }
        }

        /// <summary>
        /// Copies each child's label into its caption; boolean children without HideLabel get a
        /// single space instead.
        /// </summary>
        public override void Refresh() {
            base.Refresh();
            if(!(m_container is TableLayoutPanel)) {
                return;
            }
            foreach(var child in ViewSpec.GetCommChildren<IViewSpec>(false)) {
                if(child.ControlProxy!=null && child.ControlProxy.RawControl is Control && m_labelMap.ContainsKey((Control)child.ControlProxy.RawControl)) {
                    m_labelMap[(Control)child.ControlProxy.RawControl].Text=child is BooleanViewSpec && !((BooleanViewSpec)child).HideLabel?" ":child.Label; // Empty string creates flicker
                }
            }
        }
    }


}
