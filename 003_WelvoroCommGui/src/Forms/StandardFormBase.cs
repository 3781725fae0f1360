/*
 * Declares callback delegates for standard forms and StandardFormTypes, which lists their fixed
 * button layouts, from none through three numbered buttons.
 */
using System.Windows.Forms;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Gui.Forms {
    public delegate void ApplyPreferences();
    public delegate void EditorDialogHelp();
    public delegate void SelectedPreferenceGroup(string path);
    public delegate void StandardFormAuxCheckboxChanged();
    public delegate void StandardFormButtonPressed(string button);

    public enum StandardFormTypes {
        None,
        OkCancel,
        DoneOnly,
        OKOnly,
        CloseOnly,
        CancelOnly,
        YesNo,
        Button1Button2Cancel,
        Button1Button2Button3,
        Button1Button2
    }
}
