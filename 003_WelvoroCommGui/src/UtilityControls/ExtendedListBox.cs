/*
 * A single-selection list box that holds atom lists. Each item is shown as its atoms' display
 * values joined by commas, and GetData returns the stored lists in display order.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.UtilityControls
{
  public class ExtendedListBox : ListBox
  {
    private class ListBoxData
    {
      private IAtomList m_data;

      public IAtomList Data
      {
        get { return m_data; }
      }

      public ListBoxData(IAtomList data)
      {
        m_data = data;
      }

      /// <summary>
      /// ListBox shows each item through ToString, so this text is what appears in the list. A null
      /// list shows as an empty line.
      /// </summary>
      public override string ToString()
      {
        if ( Data == null )
        {
          return string.Empty;
        }

        List<IAtomComm> atomComms = Data.RawAtoms;

        List<string> strings = new List<string>();

        foreach(IAtomComm atomComm in atomComms )
        {
          strings.Add(atomComm.DisplayValue);
        }
        return StringUtilities.JoinByComma(strings);
      }
    }

    public ExtendedListBox() : base()
    {
      SelectionMode = SelectionMode.One;
    }

    public void AddCommDataItem(IAtomList data)
    {
      Items.Add(new ListBoxData(data));
    }

    public void ClearAllItems()
    {
      Items.Clear();
    }

    public List<IAtomList> GetData()
    {
      List<IAtomList> atomList = new List<IAtomList>();

      foreach( object item in Items )
      {
        // Items added by other means than AddCommDataItem are skipped.
        if( item is ListBoxData)
        {
          atomList.Add(((ListBoxData)item).Data);
        }
      }
      return atomList;
    }
  }
}
