namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Entry of a list or combo box: the text shown and the object it stands for.
    /// </summary>
    public class CustomListItem
    {
        public CustomListItem(string text, object obj)
        {
            Text = text;
            Object = obj;
        }

        public string Text { get; set; }

        public object Object { get; set; }

        public override string ToString()
        {
            return Text;
        }
    }
}
