/*
 * Declares a page-size choice for pagination controls and the delegate types the user controls use
 * for their events. Most delegates take no arguments or follow the Windows Forms shape of a sender
 * plus EventArgs or a subclass; a few carry a typed payload such as an ICommBase, a search string
 * or a tree node.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.UserControls {
    //--Enums
    public enum PaginationCountControlValues {
        /// <summary>
        /// Pagination10 is 0 and so the default value; PaginationAll is 4, after the numeric sizes.
        /// </summary>
        Pagination10,
        Pagination25,
        Pagination50,
        Pagination100,
        PaginationAll
    }
    //~Enums

    //--Delegates
    public delegate void OnSelectionChanged(Object sender, EventArgs args);
    public delegate void OnStateApplierShowChanged(Object sender, bool showAppliers);
    public delegate void SelectionChanged(Object sender, ICommBase comm);
    public delegate void OnSearchWanted(Object sender, String search);
    public delegate void SearchInitiated(String search);
    public delegate void BeforeContextShow(Object sender, MouseEventArgs e);
    public delegate void AfterSelectTreeViewItem(Object sender, TreeViewEventArgs e);
    public delegate void AfterDoubleClickTreeViewItem(Object sender, EventArgs e);
    public delegate void AfterSelectTreeItem(Object sender, TreeViewEventArgs e);
    public delegate void RefreshPressed();
    public delegate void ComboSelectionChanged();
    public delegate void ApplyEditor();
    public delegate void ResetEditor();
    public delegate void EditorUseAsDefaultChange();
    public delegate void EditorSynchronizeChange();
    public delegate void EditorNameChange();
    public delegate void EditorDialogCancel();
    public delegate void EditorDialogOK();
    public delegate void EditorDialogExport();
    public delegate void EditorDialogReset();
    public delegate void EditorDialogApply();
    public delegate void EditorDialogRemove();
    public delegate void EditorDialogOKButton();
    public delegate void UnitsChanged();
    public delegate void ColumnClick(Object sender, ColumnClickEventArgs e);
    public delegate void ColorValueChanged();
    public delegate void EditScriptsTextChanged();
    public delegate void ChooseButtonClick(Object sender, EventArgs e);
    public delegate void PreviousButtonClick(Object sender, EventArgs e);
    public delegate void NextButtonClick(Object sender, EventArgs e);
    public delegate void PaginationDragStarted(Object sender, EventArgs e);
    public delegate void PaginationDragEnded(Object sender, EventArgs e);
    public delegate void PaginationCountChanged(Object sender, EventArgs e);
    public delegate void SliderOpened();
    public delegate void SliderClosed();
    /// <summary>
    /// A delegate with the same name and signature is declared in the UtilityControls namespace;
    /// the two are distinct types, so a file importing both namespaces must qualify the name.
    /// </summary>
    public delegate void ValueChanged();
    public delegate void SelectedIndexChanged(Object sender, EventArgs e);
    public delegate void OnEditChild(Object sender, EventArgs args);
    public delegate void OnLinkClickedHandler(object sender, ExpressionPanelEventArgs args);
    /// <summary>
    /// Forms here resolves through the enclosing Welvoro namespaces, not through the using of
    /// System.Windows.Forms, which imports only types.
    /// </summary>
    public delegate void OnPreMethodArgsDialogOpen(Object sender, Forms.MethodArgsPicker obj);
    public delegate void OnSelectCommHandler(Object sender, ICommBase obj);
    /// <summary>
    /// Takes the Windows Forms TreeNode rather than the ITreeNode abstraction, plus a group name
    /// string and a data dictionary.
    /// </summary>
    public delegate void OnPostConstructionTreeNode(Object sender, TreeNode newNode, String groupNode, Dictionary<string, object> data);
    //~Delegates
}
