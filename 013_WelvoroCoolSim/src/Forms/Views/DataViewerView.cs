/*
 * Shows a controller-supplied sheet of rows and columns in a virtual-mode grid, so every value,
 * colour and tooltip is read from m_sheet when a cell is painted. It sends the user's actions back
 * as named commands through send: typing, bulk set, paste, revert, sort clicks, Apply, the pending
 * link and closing. HandleCommandEvent stores each reply through take and redraws with showSheet.
 * submitEdit and OnFormClosing read m_problem right after sending, so the code expects the
 * controller's answer to arrive during the send call. Layout is done by hand in layoutContent on
 * load, resize and every status change.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    // A report sheet with one row per part: sortable columns, cells edited in
    // place, in bulk or by pasting, with the changes kept pending until Apply.
    public partial class DataViewerView : ViewBase
    {
        /// <summary>
        /// Margin in logical pixels around the content, scaled through px by both fitWindow and
        /// layoutContent.
        /// </summary>
        private const int Edge = 24;
        /// <summary>
        /// Most rows fitWindow sizes the first window height for; it uses between 4 and this many.
        /// </summary>
        private const int StartRows = 16;
        private const int SortArrow = 19;

        /// <summary>
        /// Latest sheet from the controller, replaced by each take; grid row and column indexes map
        /// straight onto its Rows and Columns.
        /// </summary>
        private DetailsSheet m_sheet;
        /// <summary>
        /// Pending change set; its Count drives the Apply button, the pending link and the close
        /// prompt.
        /// </summary>
        private DetailsChanges m_changes;
        /// <summary>
        /// Banner text, replaced only when a reply carries a string Message, so it survives replies
        /// without one.
        /// </summary>
        private string m_message = "";
        /// <summary>
        /// Whether the banner reports a problem; submitEdit and OnFormClosing read it right after a
        /// send to detect a refusal.
        /// </summary>
        private bool m_problem;
        /// <summary>
        /// True only while submitEdit is sending, so HandleCommandEvent refreshes just the status
        /// and the grid's own edit events do not submit again.
        /// </summary>
        private bool m_validating;
        /// <summary>
        /// Set when the last submitted value was refused; CellEndEdit then clears the refusal
        /// banner.
        /// </summary>
        private bool m_editRefused;
        /// <summary>
        /// Set once the open cell's value has been accepted, so the later validating and pushed
        /// events of the same edit send nothing; CellEndEdit resets it.
        /// </summary>
        private bool m_submitted;
        /// <summary>
        /// Cell text when the edit opened, used to skip sending unchanged text.
        /// </summary>
        private string m_editStart;
        /// <summary>
        /// Set by openEditor for a TILE sheet; once set, each later activation of this window sends
        /// Reload.
        /// </summary>
        private bool m_reloadOnActivate;
        /// <summary>
        /// Lets the second pass through OnFormClosing close without asking again.
        /// </summary>
        private bool m_closeConfirmed;
        /// <summary>
        /// Editability the footer was last arranged for; null until the first showSheet, and null
        /// never equals a bool, so that first call always arranges.
        /// </summary>
        private bool? m_arrangedEditable;
        /// <summary>
        /// Selection captured by take before the sheet is replaced; null means nothing is kept, and
        /// showSheet consumes it.
        /// </summary>
        private List<(string, string)> m_keptSelection;
        private (string, string)? m_keptCurrent;

        /// <summary>
        /// Only builds the controls; the sheet arrives later with LoadAndShowDialog.
        /// </summary>
        public DataViewerView( Welvoro.Comm.Context.ICommContext context )
            : base( context )
        {
            this.InitializeComponent();   //Create the windows controls.
            return;
        }

        /*
        commandEvent

        This is the function that gets called when the Controller wants to
        communicate with the View e.g. the Form in winforms. The function name
        here should never change, and the Controller assumes it is the function
        it calls to send updates to the view.
         */
        public override void HandleCommandEvent( IModel sender, CommandEventArgs args )
        {
            switch( args.CommandName )
            {
                // A first load always rebuilds the columns; ShowDialog is modal and returns only
                // when the window closes.
                case "LoadAndShowDialog":
                    this.take( args.Data );
                    this.buildColumns();
                    this.showSheet();
                    if( !this.Visible ) this.ShowDialog();
                    break;

                case "SheetChanged":
                    this.take( args.Data );
                    if( this.m_validating )
                    {
                        //An edit is being submitted: only the status catches up
                        //now, the sheet is shown once the edit has ended.
                        this.showStatus();
                    }
                    else
                    {
                        // Columns are rebuilt only when keys or heads differ, because buildColumns
                        // drops the rows and resets every width the user may have dragged.
                        if( !this.sameColumns()) this.buildColumns();
                        this.showSheet();
                    }
                    break;
            }
            return;
        }

        /// <summary>
        /// Stores the controller's reply; the dictionary must hold Sheet and Changes, or the
        /// indexer throws KeyNotFoundException.
        /// </summary>
        private void take( Dictionary<string, object> data )
        {
            // The selection is read from the rows still on screen, before the sheet is replaced.
            if( this.m_sheet != null && this.m_keptSelection == null )
            {
                this.m_keptSelection = this.selectedKeys();
                this.m_keptCurrent = this.keyOf( this.grid.CurrentCell );
            }
            this.m_sheet = (DetailsSheet)data["Sheet"];
            this.m_changes = (DetailsChanges)data["Changes"];
            var banner = data["Message"] as string;
            // A missing or non-string Message keeps the old banner and flag; when Message is
            // present, Problem must be a bool or the cast throws.
            if( banner != null )
            {
                this.m_message = banner;
                this.m_problem = (bool)data["Problem"];
            }
            return;
        }

        private void send( string command, Dictionary<string, object> data = null )
        {
            // A null payload becomes an empty dictionary, so the controller always receives one.
            this.FireViewPropertyChanged( this, this.CreateCommandEventArgs( command, data ?? new Dictionary<string, object>() ) );
            return;
        }

        private void sendEdits( List<DetailsEdit> edits )
        {
            // An empty list sends nothing, for example a paste that lands entirely outside the
            // table.
            if( edits.Count > 0 )
            {
                this.send( "SetCells", new Dictionary<string, object> { { "Edits", edits } } );
            }
            return;
        }

        /// <summary>
        /// True when the grid's columns match the sheet's in count, order, key (from Tag) and
        /// header text.
        /// </summary>
        private bool sameColumns()
        {
            if( this.grid.Columns.Count != this.m_sheet.Columns.Count ) return false;
            for( int i = 0; i < this.m_sheet.Columns.Count; i++ )
            {
                if( (string)this.grid.Columns[i].Tag != this.m_sheet.Columns[i].Key
                    || this.grid.Columns[i].HeaderText != headerText( this.m_sheet.Columns[i] ) )
                    return false;
            }
            return true;
        }

        private static string headerText( DetailsColumn column )
        {
            // Label and unit go on two lines, matching the two-line header height set in
            // styleGrid.
            return string.IsNullOrEmpty( column.Unit ) ? column.Label : column.Label + "\n" + column.Unit;
        }

        private void buildColumns()
        {
            // Dropping the rows first makes showSheet see a row count different from a non-empty
            // sheet's, so it repopulates the rows.
            this.grid.RowCount = 0;
            this.grid.Columns.Clear();
            foreach( var column in this.m_sheet.Columns )
            {
                // Programmatic sort mode keeps the grid from sorting itself; header clicks go to
                // the controller and the glyphs follow m_sheet.SortKey.
                var added = new DataGridViewTextBoxColumn
                {
                    Name = column.Key,
                    Tag = column.Key,
                    HeaderText = headerText( column ),
                    SortMode = DataGridViewColumnSortMode.Programmatic,
                    Frozen = column.Frozen,
                    Resizable = DataGridViewTriState.True,
                    AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                };
                //Numbers line up at the right and words at the left; the heads
                //sit at the bottom on the same side as their column.
                added.HeaderCell.Style.Alignment = column.Numeric
                    ? DataGridViewContentAlignment.BottomRight
                    : DataGridViewContentAlignment.BottomLeft;
                added.DefaultCellStyle.Alignment = column.Numeric
                    ? DataGridViewContentAlignment.MiddleRight
                    : DataGridViewContentAlignment.MiddleLeft;
                // The wider right padding (25 against the default 6) is matched by fitColumns'
                // numeric padding, 41 against 22, a difference of 19 in both.
                if( column.Numeric ) added.DefaultCellStyle.Padding = new Padding(this.px( 6 ), 0, this.px( 25 ), 0);
                this.grid.Columns.Add( added );
            }
            // Before the handle exists, DataViewerView_Load fits the columns instead.
            if( this.IsHandleCreated ) this.fitColumns();
            return;
        }

        private void showSheet()
        {
            this.Text = "Details";
            this.heading.Text = this.m_sheet.Heading;
            this.intro.Text = this.m_sheet.Intro;
            // A read-only sheet hides every editing control, while Copy and the editor link stay
            // available.
            this.bulkLabel.Visible = this.bulkText.Visible = this.bulkSet.Visible
                = this.setItem.Visible = this.revertItem.Visible = this.editSeparator.Visible = this.pasteItem.Visible
                = !this.m_sheet.ReadOnly;
            var hasEditor = !string.IsNullOrEmpty( this.m_sheet.LinkLabel );
            this.editorButton.Text = this.editorItem.Text = this.m_sheet.LinkLabel;
            this.editorButton.Visible = this.editorItem.Visible = this.editorSeparator.Visible = hasEditor;
            this.applyButton.Visible = !this.m_sheet.ReadOnly;
            // The footer is rearranged only when editability changes, so ordinary reloads leave
            // its buttons alone.
            if( this.m_arrangedEditable != !this.m_sheet.ReadOnly )
            {
                this.footer.Arrange( !this.m_sheet.ReadOnly ? new Button[] { this.applyButton, this.closeButton } : new Button[] { this.closeButton }, this );
                this.m_arrangedEditable = !this.m_sheet.ReadOnly;
            }

            //Keep the selection and the scroll position across a reload.
            var selected = this.m_keptSelection ?? this.selectedKeys();
            // The kept current cell is only valid together with a kept selection; otherwise both
            // come from the grid as it stands.
            var current = this.m_keptSelection != null ? this.m_keptCurrent : keyOf( this.grid.CurrentCell );
            // Consumed here, so the next take captures afresh.
            this.m_keptSelection = null;
            var firstRow = this.grid.FirstDisplayedScrollingRowIndex;
            var offset = this.grid.HorizontalScrollingOffset;
            // Rows are reset only when the count changes; with the same count the Invalidate below
            // repaints the virtual cells from the new sheet.
            var reloader = this.grid.RowCount != this.m_sheet.Rows.Count;
            if( reloader )
            {
                this.grid.RowCount = 0;
                this.grid.RowCount = this.m_sheet.Rows.Count;
            }
            foreach( DataGridViewColumn column in this.grid.Columns )
            {
                column.HeaderCell.SortGlyphDirection = this.m_sheet.SortKey == (string)column.Tag
                    ? ( this.m_sheet.SortAscending ? SortOrder.Ascending : SortOrder.Descending )
                    : SortOrder.None;
            }
            this.restoreSelection( selected, current );
            // Scrolling is restored only after a row reset, clamped to the last row: a view that
            // started at row 50 and reloads with 30 rows starts at row 29.
            if( reloader && firstRow >= 0 && this.grid.RowCount > 0 )
            {
                this.grid.FirstDisplayedScrollingRowIndex = Math.Min( firstRow, this.grid.RowCount - 1 );
                // A narrower table can refuse the old offset; the exception is ignored and the
                // grid keeps its own offset.
                try { this.grid.HorizontalScrollingOffset = offset; } catch( ArgumentOutOfRangeException ) { }
            }
            this.grid.Invalidate();    //The colouring depends on the shared change set.
            this.showStatus();
            this.updateCommands();
            if( this.IsHandleCreated ) this.layoutContent();
            return;
        }

        //The selected cells, by row guid and column key.
        private List<(string, string)> selectedKeys()
        {
            var keys = new List<(string, string)>();
            foreach( DataGridViewCell cell in this.grid.SelectedCells )
            {
                var key = this.keyOf( cell );
                if( key.HasValue && key.Value.Item1 != null && key.Value.Item2 != null ) keys.Add( key.Value );
            }
            return keys;
        }

        //A cell's row guid and column key, when it is one of this sheet's: the
        //value follows the cell rather than a screen position, so a reload that
        //sorts the rows keeps it on the same part.
        private (string, string)? keyOf( DataGridViewCell cell )
        {
            // Bounds are checked against m_sheet, not the grid, so the result comes from whichever
            // sheet is held at the time of the call.
            if( cell == null || this.m_sheet == null || cell.RowIndex < 0 || cell.RowIndex >= this.m_sheet.Rows.Count
                || cell.ColumnIndex < 0 ) return null;
            return (this.m_sheet.Rows[cell.RowIndex].Guid, (string)this.grid.Columns[cell.ColumnIndex].Tag);
        }

        //Put the current cell and the selection back onto the parts that had
        //them; without a current cell the first cell takes it.
        private void restoreSelection( List<(string, string)> selected, (string, string)? current )
        {
            if( this.grid.RowCount == 0 || this.grid.ColumnCount == 0 ) return;
            // Row index by guid; when two rows share a guid, the later one wins.
            var rows = new Dictionary<string, int>();
            Point at( string guid, string key )
            {
                int row;
                if( !rows.TryGetValue( guid, out row ) || !this.grid.Columns.Contains( key ) ) return new Point( -1, -1 );
                return new Point( this.grid.Columns[key].Index, row );
            }
            for( int i = 0; i < this.m_sheet.Rows.Count; i++ ) rows[this.m_sheet.Rows[i].Guid] = i;
            var point = current.HasValue && current.Value.Item1 != null && current.Value.Item2 != null
                ? at( current.Value.Item1, current.Value.Item2 ) : new Point( -1, -1 );
            // Setting CurrentCell also selects it, which is why the selection is cleared and
            // rebuilt after this.
            if( point.Y >= 0 ) this.grid.CurrentCell = this.grid[point.X, point.Y];
            else if( this.grid.CurrentCell == null ) this.grid.CurrentCell = this.grid[0, 0];
            this.grid.ClearSelection();
            foreach( var key in selected )
            {
                var spot = at( key.Item1, key.Item2 );
                if( spot.Y >= 0 ) this.grid[spot.X, spot.Y].Selected = true;
            }
            // With nothing kept, the current cell alone stays selected.
            if( selected.Count == 0 && this.grid.CurrentCell != null ) this.grid.CurrentCell.Selected = true;
            return;
        }

        /// <summary>
        /// Null for any position outside the sheet, including header rows and columns at -1.
        /// </summary>
        private DetailsCell cellAt( int row, int column )
        {
            if( this.m_sheet == null || row < 0 || row >= this.m_sheet.Rows.Count || column < 0
                || column >= this.m_sheet.Columns.Count ) return null;
            return this.m_sheet.Rows[row][this.m_sheet.Columns[column].Key];
        }

        /// <summary>
        /// Typable only when the cell exists and is editable, the sheet is not read-only and the
        /// column is not computed.
        /// </summary>
        private bool canType( int row, int column )
        {
            var cell = this.cellAt( row, column );
            return cell != null && cell.Editable && !this.m_sheet.ReadOnly && !this.m_sheet.Columns[column].Computed;
        }

        private bool isPending( int row, int column )
        {
            // False whenever there is no change set or the row lies outside the sheet.
            return this.m_changes != null && row >= 0 && row < this.m_sheet.Rows.Count
                && column >= 0 && this.m_changes.IsPending( this.m_sheet.Rows[row].Guid, this.m_sheet.Columns[column].Key );
        }

        private void grid_CellValueNeeded( object sender, DataGridViewCellValueEventArgs e )
        {
            var cell = this.cellAt( e.RowIndex, e.ColumnIndex );
            // Not-applicable cells show a dash, and positions outside the sheet show an empty
            // text.
            e.Value = cell == null ? "" : cell.Applies ? cell.Text : "—";
            return;
        }

        private void grid_CellFormatting( object sender, DataGridViewCellFormattingEventArgs e )
        {
            var cell = this.cellAt( e.RowIndex, e.ColumnIndex );
            if( cell == null ) return;
            // Order matters: a not-applicable cell is never coloured as pending, and a pending
            // cell is never greyed as read-only.
            if( !cell.Applies )
            {
                e.CellStyle.BackColor = DaylightTheme.Ground;
                e.CellStyle.ForeColor = DaylightTheme.InkMuted;
                e.CellStyle.SelectionForeColor = DaylightTheme.InkMuted;
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            }
            else if( this.isPending( e.RowIndex, e.ColumnIndex ) )
            {
                e.CellStyle.BackColor = DaylightTheme.WarningTint;
                e.CellStyle.SelectionBackColor = DaylightTheme.Tint( DaylightTheme.Warning, 0.24 );
            }
            else if( !this.canType( e.RowIndex, e.ColumnIndex ) )
            {
                e.CellStyle.ForeColor = DaylightTheme.InkSecondary;
                e.CellStyle.SelectionForeColor = DaylightTheme.InkSecondary;
            }
            return;
        }

        private void grid_CellToolTipTextNeeded( object sender, DataGridViewCellToolTipTextNeededEventArgs e )
        {
            var cell = this.cellAt( e.RowIndex, e.ColumnIndex );
            // A null reason becomes an empty text.
            if( cell != null ) e.ToolTipText = cell.Why ?? "";
            return;
        }

        //The value under the cell when it opens is kept, so leaving it with the
        //same text sends no change.
        private void grid_CellBeginEdit( object sender, DataGridViewCellCancelEventArgs e )
        {
            // This also cancels edits started by a keystroke or F2 on cells that cannot be typed
            // in.
            if( !this.canType( e.RowIndex, e.ColumnIndex ) )
            {
                e.Cancel = true;
                return;
            }
            this.m_editStart = this.cellAt( e.RowIndex, e.ColumnIndex ).Text;
            this.m_editRefused = false;
            return;
        }

        //Send one cell's typed value to the controller; a refused value keeps
        //the editor open and marks it.
        private bool submitEdit( int row, int column, string text )
        {
            // Sends nothing when this edit was already accepted or the text is unchanged: a cell
            // opened with 12 and left with 12 is not sent.
            if( this.m_submitted || text == this.m_editStart ) return true;
            // While this flag is set, a SheetChanged reply updates only the status, because
            // rebuilding the rows mid-edit would disturb the open editor.
            this.m_validating = true;
            try
            {
                var edits = new List<DetailsEdit> { new DetailsEdit( this.m_sheet.Rows[row].Guid,
                    this.m_sheet.Columns[column].Key, text ) };
                this.sendEdits( edits );
            }
            finally
            {
                this.m_validating = false;
            }
            if( this.m_problem )      //The value was refused: the editor stays open.
            {
                this.m_editRefused = true;
                // The editor's tint marks the refused text until the user changes it or cancels.
                if( this.grid.EditingControl != null ) this.grid.EditingControl.BackColor = DaylightTheme.InvalidTint;
                return false;
            }
            this.m_editRefused = false;
            this.m_submitted = true;
            return true;
        }

        //Offer whatever is still typed in the current cell before the table is
        //changed; false when the value is refused.
        private bool commitEdit()
        {
            // With no cell being typed in there is nothing to submit, and the caller may go on.
            if( !this.grid.IsCurrentCellInEditMode ) return true;
            var cell = this.grid.CurrentCell;
            // A null edited value is sent as an empty text.
            if( !this.submitEdit( cell.RowIndex, cell.ColumnIndex, Convert.ToString( cell.EditedFormattedValue ) ?? "" ) )
                return false;
            // EndEdit then raises the grid's validating and pushed events, which m_submitted keeps
            // from sending the value again.
            return this.grid.EndEdit();
        }

        //Leaving a cell submits its text; a refused value holds the cell.
        private void grid_CellValidating( object sender, DataGridViewCellValidatingEventArgs e )
        {
            // Skipped while a submit is already sending, so one edit is never sent twice.
            if( this.grid.IsCurrentCellInEditMode && !this.m_validating
                && !this.submitEdit( e.RowIndex, e.ColumnIndex, e.FormattedValue as string ?? "" ) )
                e.Cancel = true;
            return;
        }

        private void grid_CellValuePushed( object sender, DataGridViewCellValueEventArgs e )
        {
            // Virtual mode pushes the value after validation; this sends it only when no submit
            // for this edit has happened yet.
            if( !this.m_submitted && !this.m_validating )
                this.submitEdit( e.RowIndex, e.ColumnIndex, Convert.ToString( e.Value ) ?? "" );
            return;
        }

        private void grid_CellEndEdit( object sender, DataGridViewCellEventArgs e )
        {
            // Reset so the next edit can submit again.
            this.m_submitted = false;
            if( this.m_editRefused )
            {
                //The refusal's message ends with the edit.
                this.m_editRefused = false;
                this.m_message = "";
                this.m_problem = false;
            }
            //Show the sheet again once the edit has fully ended.
            this.BeginInvoke( (Action)delegate
            {
                // The window may have been disposed before the posted call runs.
                if( !this.IsDisposed ) this.showSheet();
            } );
            return;
        }

        private void grid_DataError( object sender, DataGridViewDataErrorEventArgs e )
        {
            // Conversion and formatting errors are dropped instead of raising the grid's default
            // error dialog.
            e.ThrowException = false;
            return;
        }

        private void grid_CellDoubleClick( object sender, DataGridViewCellEventArgs e )
        {
            // Double clicks on a header or outside any cell are ignored.
            if( e.RowIndex < 0 || e.ColumnIndex < 0 ) return;
            if( this.canType( e.RowIndex, e.ColumnIndex ) ) this.grid.BeginEdit( true );
            else if( !string.IsNullOrEmpty( this.m_sheet.LinkLabel ) ) this.openEditor();
            return;
        }

        private void grid_ColumnHeaderMouseClick( object sender, DataGridViewCellMouseEventArgs e )
        {
            // An open cell is committed first; a refused value blocks the sort.
            if( e.Button != MouseButtons.Left || e.ColumnIndex < 0 || !this.commitEdit() ) return;
            var key = (string)this.grid.Columns[e.ColumnIndex].Tag;
            // Clicking the sorted column flips the direction, and any other column starts
            // ascending: sorted on A ascending, a click on A asks for descending and a click on B
            // for ascending.
            var ascending = this.m_sheet.SortKey != key || !this.m_sheet.SortAscending;
            this.send( "SortData", new Dictionary<string, object> { { "Key", key }, { "Ascending", ascending } } );
            return;
        }

        private void grid_CellMouseDown( object sender, DataGridViewCellMouseEventArgs e )
        {
            //A right click on a cell outside the selection makes it the
            //current cell; a selected cell keeps the selection as it is.
            if( e.Button == MouseButtons.Right && e.RowIndex >= 0 && e.ColumnIndex >= 0
                && !this.grid[e.ColumnIndex, e.RowIndex].Selected && this.commitEdit() ) this.grid.CurrentCell = this.grid[e.ColumnIndex, e.RowIndex];
            return;
        }

        private void grid_KeyDown( object sender, KeyEventArgs e )
        {
            // While typing, the editing text box handles its own Ctrl+V; Ctrl+C falls through to
            // the grid's built-in copy.
            if( this.grid.IsCurrentCellInEditMode ) return;
            if( e.Control && e.KeyCode == Keys.V )
            {
                this.paste();
                e.Handled = true;
            }
            return;
        }

        private void grid_SelectionChanged( object sender, EventArgs e )
        {
            this.updateCommands();
            return;
        }

        private List<DataGridViewCell> typableSelection()
        {
            // Selected cells that can take typed text, used to enable Set and its menu item.
            return this.grid.SelectedCells.Cast<DataGridViewCell>().Where( c => this.canType( c.RowIndex, c.ColumnIndex ) ).ToList();
        }

        private void updateCommands()
        {
            // TextChanged on the bulk box can fire before any sheet has arrived.
            if( this.m_sheet == null ) return;
            // Set needs non-blank text and at least one typable selected cell; Apply needs at
            // least one pending change.
            this.bulkSet.Enabled = this.bulkText.Text.Trim().Length > 0 && this.typableSelection().Count > 0;
            this.applyButton.Enabled = this.m_changes != null && this.m_changes.Count > 0;
            this.editorButton.Enabled = this.grid.CurrentCell != null;
        }

        private void setSelected( string text )
        {
            if( !this.commitEdit() ) return;
            // Every selected cell is sent, typable or not, in row then column order.
            var edits = this.grid.SelectedCells.Cast<DataGridViewCell>()
                .OrderBy( c => c.RowIndex ).ThenBy( c => c.ColumnIndex )
                .Select( c => new DetailsEdit( this.m_sheet.Rows[c.RowIndex].Guid, this.m_sheet.Columns[c.ColumnIndex].Key, text ) ).ToList();
            this.sendEdits( edits );
            return;
        }

        private void paste()
        {
            // Nothing is pasted into a read-only sheet, without text on the clipboard, without a
            // current cell, or when the open cell's value is refused.
            if( this.m_sheet.ReadOnly || !Clipboard.ContainsText() || this.grid.CurrentCell == null || !this.commitEdit() ) return;
            // Lines are split on line breaks and cells on tabs after trailing breaks are dropped:
            // "1\t2\r\n3\t4\r\n" gives two rows of two.
            var rows = Clipboard.GetText().Replace( "\r\n", "\n" ).TrimEnd( '\n' ).Split( '\n' ).Select( line => line.Split( '\t' ) ).ToList();
            if( rows.Count == 1 && rows[0].Length == 1 )      //One value across the selection, as Excel does with typing it.
            {
                this.setSelected( rows[0][0] );
                return;
            }
            var selection = this.grid.SelectedCells.Cast<DataGridViewCell>().ToList();
            // The block is anchored at the top-left of the selection: the lowest row index and the
            // leftmost column on screen.
            var firstRow = selection.Count > 0 ? selection.Min( c => c.RowIndex ) : this.grid.CurrentCell.RowIndex;
            var left = selection.Count > 0 ? selection.Min( c => this.grid.Columns[c.ColumnIndex].DisplayIndex ) : this.grid.CurrentCell.OwningColumn.DisplayIndex;
            // Only visible columns in display order, so the pasted block lands as the user sees
            // the columns laid out.
            var columns = this.grid.Columns.Cast<DataGridViewColumn>().Where( c => c.Visible ).OrderBy( c => c.DisplayIndex ).ToList();
            var firstColumn = columns.FindIndex( c => c.DisplayIndex == left );
            //Anything the clipboard reaches past the table's bottom or to its
            //right is left behind without complaint — rows are not something
            //the sheet grows.
            var edits = new List<DetailsEdit>();
            // With the anchor on row 5 of a 7-row sheet, a three-line paste fills rows 5 and 6 and
            // drops the third line.
            for( int r = 0; r < rows.Count && firstRow + r < this.m_sheet.Rows.Count; r++ )
                for( int c = 0; c < rows[r].Length && firstColumn + c < columns.Count; c++ )
                    edits.Add( new DetailsEdit( this.m_sheet.Rows[firstRow + r].Guid, (string)columns[firstColumn + c].Tag, rows[r][c] ) );
            this.sendEdits( edits );
            return;
        }

        private void copy()
        {
            // GetClipboardContent follows the grid's copy mode, so the copied text carries no
            // header texts.
            if( this.grid.GetCellCount( DataGridViewElementStates.Selected ) > 0 )
            {
                var content = this.grid.GetClipboardContent();
                if( content != null ) Clipboard.SetDataObject( content );
            }
            return;
        }

        private void revertSelected()
        {
            if( !this.commitEdit() ) return;
            // Only pending cells are reverted, sent with a null value under their own command.
            var edits = this.grid.SelectedCells.Cast<DataGridViewCell>()
                .Where( c => this.isPending( c.RowIndex, c.ColumnIndex ) )
                .Select( c => new DetailsEdit( this.m_sheet.Rows[c.RowIndex].Guid, this.m_sheet.Columns[c.ColumnIndex].Key, null ) ).ToList();
            if( edits.Count > 0 ) this.send( "RevertCells", new Dictionary<string, object> { { "Edits", edits } } );
            return;
        }

        //Open the current row's part in its editor. A tile's editor may change
        //more than this row, so the listing reloads when this window is
        //active again.
        private void openEditor()
        {
            if( this.grid.CurrentCell == null || !this.commitEdit() ) return;
            if( this.m_sheet.Kind == "TILE" ) this.m_reloadOnActivate = true;
            // The guid comes from the current cell's row, whichever column the cell is in.
            this.send( "EditComponent", new Dictionary<string, object> { { "Guid", this.m_sheet.Rows[this.grid.CurrentCell.RowIndex].Guid } } );
            return;
        }

        private void cellMenu_Opening( object sender, CancelEventArgs e )
        {
            // No menu opens over an empty grid or before any sheet has arrived.
            if( this.m_sheet == null || this.grid.RowCount == 0 )
            {
                e.Cancel = true;
                return;
            }
            var selected = this.grid.GetCellCount( DataGridViewElementStates.Selected );
            this.setItem.Enabled = this.typableSelection().Count > 0;
            this.revertItem.Enabled = this.grid.SelectedCells.Cast<DataGridViewCell>().Any( c => this.isPending( c.RowIndex, c.ColumnIndex ) );
            this.copyItem.Enabled = selected > 0;
            this.pasteItem.Enabled = Clipboard.ContainsText();
            this.editorItem.Enabled = this.grid.CurrentCell != null;
            return;
        }

        private void showStatus()
        {
            var provisional = this.m_changes == null ? 0 : this.m_changes.Count;
            var text = this.m_message;
            // The empty-sheet notice shows only when there is no banner.
            if( String.IsNullOrEmpty( text ) && this.m_sheet != null && this.m_sheet.Rows.Count == 0 )
                text = "There is nothing of this kind to list.";
            this.status.Text = text ?? "";
            this.status.ForeColor = this.m_problem ? DaylightTheme.Danger : DaylightTheme.InkSecondary;
            if( provisional == 0 ) this.pending.Visible = false;
            else
            {
                // Three pending changes read "3 changes not applied yet · Revert"; the link area
                // starts after the prefix, so only Revert is clickable.
                var prefix = provisional.ToString() + ( provisional == 1 ? " change" : " changes" ) + " not applied yet · ";
                this.pending.Text = prefix + "Revert";
                this.pending.LinkArea = new LinkArea( prefix.Length, "Revert".Length );
                this.pending.Visible = true;
            }
            this.updateCommands();
            if( this.IsHandleCreated ) this.layoutContent();
            return;
        }

        private void bulkSet_Click( object sender, EventArgs e )
        {
            // The bulk value is sent trimmed.
            this.setSelected( this.bulkText.Text.Trim() );
            return;
        }

        private void applyButton_Click( object sender, EventArgs e )
        {
            // Apply is sent only once the open cell's value has been accepted.
            if( this.commitEdit() ) this.send( "ApplyChanges" );
            return;
        }

        private void closeButton_Click( object sender, EventArgs e )
        {
            // Goes through OnFormClosing, so pending changes are offered first.
            this.Close();
            return;
        }

        //Reload the listing when the window is active again after an editor
        //that may have changed it, unless a cell is being typed in.
        protected override void OnActivated( EventArgs e )
        {
            base.OnActivated( e );
            // Not sent while a cell is being typed in, since the reload would replace the sheet
            // under the open editor.
            if( this.m_reloadOnActivate && this.m_sheet != null && !this.grid.IsCurrentCellInEditMode ) this.send( "Reload" );
            return;
        }

        //Changes not applied yet are offered before the window closes, after
        //the open cell's value has been submitted.
        protected override void OnFormClosing( FormClosingEventArgs e )
        {
            base.OnFormClosing( e );
            // Skipped when already cancelled, already confirmed, or closed by anything but the
            // user, for example during shutdown.
            if( e.Cancel || this.m_closeConfirmed || e.CloseReason != CloseReason.UserClosing ) return;
            if( !this.commitEdit() )
            {
                e.Cancel = true;
                return;
            }
            var provisional = this.m_changes == null ? 0 : this.m_changes.Count;
            if( provisional == 0 ) return;
            // One change reads "Apply your change before closing?", four read "Apply your 4
            // changes before closing?".
            var answer = DaylightMessageBox.Show(
                "Apply your " + ( provisional == 1 ? "change" : provisional.ToString() + " changes" ) + " before closing?",
                "Details", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question );
            if( answer == DialogResult.Cancel ) e.Cancel = true;
            else if( answer == DialogResult.Yes )
            {
                this.send( "ApplyChanges" );
                // Depends on the controller's reply arriving during the send, setting m_problem.
                if( this.m_problem ) e.Cancel = true;    //The changes were refused: stay open.
                else this.m_closeConfirmed = true;
            }
            else this.m_closeConfirmed = true;
            return;
        }

        protected override void OnFormClosed( FormClosedEventArgs e )
        {
            // Closed is sent before the base class raises FormClosed.
            this.send( "Closed" );
            base.OnFormClosed( e );
            return;
        }

        private void DataViewerView_Load( object sender, EventArgs e )
        {
            // Order matters: styling sets the header and row heights and fitColumns the widths
            // that fitWindow adds up, and layoutContent then places controls in the final size.
            this.styleGrid();
            this.fitColumns();
            this.fitWindow();
            this.layoutContent();
            this.ActiveControl = this.grid;
            return;
        }

        private void styleGrid()
        {
            this.grid.ColumnHeadersDefaultCellStyle.ForeColor = DaylightTheme.Ink;
            this.grid.ColumnHeadersDefaultCellStyle.SelectionForeColor = DaylightTheme.Ink;
            this.grid.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True;
            this.grid.ColumnHeadersDefaultCellStyle.Padding = new Padding(this.px( 6 ), this.px( 4 ), this.px( 6 ), this.px( 4 ));
            this.grid.DefaultCellStyle.Padding = new Padding(this.px( 6 ), 0, this.px( 6 ), 0);
            this.grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            // Room for two lines of the strong font, the label and its unit, plus 14.
            this.grid.ColumnHeadersHeight = 2 * DaylightTheme.Strong.Height + this.px( 14 );
            // Rows are at least 26 high and grow with the cell font.
            this.grid.RowTemplate.Height = Math.Max(this.px( 26 ), this.grid.DefaultCellStyle.Font.Height + this.px( 10 ));
            this.pending.LinkColor = DaylightTheme.Accent;
            this.pending.ActiveLinkColor = DaylightTheme.AccentHover;
            this.pending.ForeColor = DaylightTheme.InkSecondary;
            return;
        }

        //Size each column to its head and to the widest text of the first
        //rows, within a cap.
        private void fitColumns()
        {
            if( this.grid.ColumnCount == 0 ) return;
            var font = this.grid.DefaultCellStyle.Font ?? this.Font;
            // At most 400 rows are measured, which bounds the cost on long sheets.
            var sample = Math.Min( this.m_sheet.Rows.Count, 400 );
            for( int i = 0; i < this.m_sheet.Columns.Count; i++ )
            {
                var column = this.m_sheet.Columns[i];
                var head = this.grid.Columns[i].HeaderCell;
                var units = !string.IsNullOrEmpty( column.Unit );
                //A head without units is measured on one line.
                head.Style.WrapMode = units ? DataGridViewTriState.NotSet : DataGridViewTriState.False;
                // The head's preferred width, measured with its wrap setting set just before.
                var width = this.grid.Columns[i].GetPreferredWidth( DataGridViewAutoSizeColumnMode.ColumnHeader, true );
                head.Style.WrapMode = DataGridViewTriState.NotSet;
                var content = 0;
                for( int r = 0; r < sample; r++ )
                {
                    var cell = this.m_sheet.Rows[r][column.Key];
                    if( cell != null && cell.Applies ) content = Math.Max( content, TextRenderer.MeasureText( cell.Text, font ).Width );
                }
                var cap = this.px( column.Frozen ? 300 : 220 );
                var padding = this.px( column.Numeric ? 41 : 22 );
                // A numeric column with a head of 80 and content of 150 gets max(82, 191) = 191,
                // under the 220 cap; no column goes below 64.
                this.grid.Columns[i].Width = Math.Max( this.px( 64 ), Math.Min( cap, Math.Max( width + this.px( 2 ), content + padding ) ) );
            }
            return;
        }

        private void fitWindow()
        {
            var edge = this.px( Edge );
            // All column widths plus a vertical scroll bar and 4, so the table fits without
            // horizontal scrolling where the screen allows.
            var table = this.grid.Columns.Cast<DataGridViewColumn>().Sum( c => c.Width )
                + SystemInformation.VerticalScrollBarWidth + this.px( 4 );
            // Room for at least 4 and at most StartRows rows: 30 rows size for 16, and 2 rows for
            // 4.
            var rows = this.grid.ColumnHeadersHeight + Math.Max( 4, Math.Min( StartRows, this.grid.RowCount ) ) * this.grid.RowTemplate.Height + this.px( 4 );
            var area = Screen.FromControl( this ).WorkingArea;
            var chrome = this.Size.Width - this.ClientSize.Width;
            // Width is at least 640 plus the margins and the window frame, and at most nine tenths
            // of the working area.
            var width = Math.Min( area.Width * 9 / 10, Math.Max( this.px( 640 ), table + 2 * edge ) + chrome );
            // The parts above and below the grid, using the same gaps that layoutContent places
            // them with.
            var height = edge + this.heading.PreferredHeight + this.px( 4 ) + this.introHeight( width - chrome - 2 * edge )
                + this.px( 12 ) + (this.bulkText.Visible ? this.bulkText.Height + this.px( 12 ) : 0)
                + this.px( 8 ) + this.px( 40 ) + this.footer.Height;
            // Height is capped at nine tenths of the working area.
            var over = Math.Min( area.Height * 9 / 10, height + rows + (this.Size.Height - this.ClientSize.Height) );
            this.Size = new Size( width, over );
            return;
        }

        private int introHeight( int width )
        {
            // A floor of 1 keeps a very narrow or negative width out of the measurement.
            return TextRenderer.MeasureText( this.intro.Text, this.intro.Font, new Size( Math.Max( 1, width ), int.MaxValue ),
                TextFormatFlags.WordBreak | TextFormatFlags.TextBoxControl | TextFormatFlags.NoPrefix ).Height;
        }

        protected override void OnResize( EventArgs e )
        {
            base.OnResize( e );
            this.layoutContent();
            return;
        }

        private int px( int logical )
        {
            return DpiUnits.Px(this, logical );
        }

        //The status line grows with the banner, and whatever is left is the
        //grid's — down to a floor.
        private void layoutContent()
        {
            // Nothing is placed before InitializeComponent has created the footer, or while the
            // window is minimized.
            if( this.footer == null || this.WindowState == FormWindowState.Minimized ) return;
            var px = this.px( Edge );
            // Content width never goes below 200, even in a very narrow window.
            var width = Math.Max( this.px( 200 ), this.ClientSize.Width - 2 * px );
            this.SuspendLayout();
            var y = px;
            this.heading.SetBounds( px, y, width, this.heading.PreferredHeight );
            y = this.heading.Bottom + this.px( 4 );
            this.intro.SetBounds( px, y, width, this.introHeight( width ) );
            y = this.intro.Bottom + this.px( 12 );
            // The bulk row takes space only when the sheet is editable.
            if( this.bulkText.Visible )
            {
                var control = this.bulkText.Height;
                var label = TextRenderer.MeasureText( this.bulkLabel.Text, this.bulkLabel.Font );
                // The label is centred vertically on the text box.
                this.bulkLabel.SetBounds( px, y + (control - label.Height) / 2, label.Width, label.Height );
                this.bulkText.SetBounds( this.bulkLabel.Right + this.px( 8 ), y, this.px( 160 ), control );
                this.bulkSet.Location = new Point( this.bulkText.Right + this.px( 8 ), y + (control - this.bulkSet.Height) / 2 );
                y += Math.Max( control, this.bulkSet.Height ) + this.px( 12 );
            }
            var linkWidth = this.pending.Visible ? this.pending.PreferredWidth : 0;
            // The status keeps at least 80, after leaving the link its own width and a 16 gap.
            var statusWidth = Math.Max( this.px( 80 ), width - linkWidth - (this.pending.Visible ? this.px( 16 ) : 0) );
            var statusHeight = Math.Max( this.status.Font.Height, TextRenderer.MeasureText( this.status.Text, this.status.Font, new Size( statusWidth, int.MaxValue ),
                TextFormatFlags.WordBreak | TextFormatFlags.TextBoxControl | TextFormatFlags.NoPrefix ).Height );
            // The banner grows to at most three lines.
            statusHeight = Math.Min( statusHeight, 3 * this.status.Font.Height );
            var gridBottom = this.ClientSize.Height - this.footer.Height - this.px( 12 ) - statusHeight;
            // The grid takes what remains between the bulk row and the status, but never less than
            // 120.
            this.gridFrame.SetBounds( px, y, width, Math.Max( this.px( 120 ), gridBottom - this.px( 8 ) - y ) );
            // The status is placed below the grid's actual bottom, which the 120 floor may push
            // down.
            gridBottom = this.gridFrame.Bottom + this.px( 8 );
            this.status.SetBounds( px, gridBottom, statusWidth, statusHeight );
            // The link sits at the right edge, level with the first status line.
            if( this.pending.Visible ) this.pending.SetBounds( px + width - linkWidth, gridBottom, linkWidth, this.status.Font.Height + this.px( 2 ) );
            this.ResumeLayout( true );
            return;
        }
    }
}
