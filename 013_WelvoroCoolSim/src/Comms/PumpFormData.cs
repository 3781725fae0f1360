/*
 * Keeps an ordered list of pump rows for a form, each row holding a quantity, a power per pump and
 * a maximum flow per pump. The constructor registers that list under a fixed key, and every method
 * reaches it through the keyed property. Rows can be appended one at a time with defaults,
 * appended in bulk from triplets, or overwritten by index. The list can also be cut down to, or
 * filled up to, a target count.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Comms
{
    public class PumpFormData : ContainerOfDocuments
    {
      public PumpFormDataItemContainer PumpFormDataItems 
      { 
        get {
          // The cast assumes the entry under this key is still the container added by the
          // constructor; any other object stored there makes this throw.
          return (PumpFormDataItemContainer)this["PumpFormDataItems"];
        } 
      }

      public PumpFormData()
      {
        Add("PumpFormDataItems", new PumpFormDataItemContainer());
      }

      public void AddDataItem(PumpFormDataItem dataItem)
      {
        PumpFormDataItems.Add(dataItem);
      }

      public void ClearAllData()
      {
        PumpFormDataItems.ClearAll();
      }

      public int GetNumDataItems()
      {
        return PumpFormDataItems.Count;
      }

      public virtual PumpFormDataItem GetItem(int index)
      {
        // Only the upper bound is checked, so an index past the end returns null while a negative
        // index goes straight to the container.
        if(index < PumpFormDataItems.Count) {
          return (PumpFormDataItem)PumpFormDataItems[index];
        }
        return null;
      }

      public PumpFormDataItem AddDefaultPumpDataItem()
      {
        PumpFormDataItem dataItem = null;
        // The new row copies quantity, power units and value, and flow from the current last row,
        // so repeated adds repeat the previous entry; with no rows it starts at zero with power in
        // "hp".
        if(PumpFormDataItems.Count > 0) {
          dataItem = GetItem(PumpFormDataItems.Count - 1);
        }
        PumpFormDataItem pumpFormData = new PumpFormDataItem();
        if(dataItem != null) {
          // copy from previous entry
          pumpFormData.Qty.Value = dataItem.Qty.Value;
          pumpFormData.PowerPerPump.PreferredUnits = dataItem.PowerPerPump.PreferredUnits;
          pumpFormData.PowerPerPump.Value = dataItem.PowerPerPump.Value;
          pumpFormData.MaxGPMPerPump.Value = dataItem.MaxGPMPerPump.Value;
        } else {
          // initialize as empty+zero
          pumpFormData.Qty.Value = 0.0;
          pumpFormData.PowerPerPump.PreferredUnits = "hp";
          pumpFormData.PowerPerPump.Value = 0.0;
          pumpFormData.MaxGPMPerPump.Value = 0.0;
        }
        PumpFormDataItems.Add(pumpFormData);
        return pumpFormData;
      }

      public void AddPumpDataItem(List<TripletComm> data)
      {
        for(int i = 0; i < data.Count; i++) {
          PumpFormDataItem pumpFormData = new PumpFormDataItem();
          // Each triplet becomes a new row appended in list order, with X, Y and Z mapped to
          // quantity, power and flow; only the power slot carries preferred units.
          pumpFormData.Qty.Quantity = data[i].X.Quantity;
          pumpFormData.Qty.Value = data[i].X.Value;
          pumpFormData.PowerPerPump.Quantity = data[i].Y.Quantity;
          pumpFormData.PowerPerPump.PreferredUnits = data[i].Y.PreferredUnits;
          pumpFormData.PowerPerPump.Value = data[i].Y.Value;
          pumpFormData.MaxGPMPerPump.Quantity = data[i].Z.Quantity;
          pumpFormData.MaxGPMPerPump.Value = data[i].Z.Value;
          PumpFormDataItems.Add(pumpFormData);
        }
      }

      public void SetPumpDataItem(int index, TripletComm data)
      {
        // The row is changed in place, and the index is not range-checked here.
        PumpFormDataItem pumpFormData = (PumpFormDataItem)(PumpFormDataItems[index]);
        pumpFormData.Qty.Quantity = data.X.Quantity;
        pumpFormData.Qty.Value = data.X.Value;
        pumpFormData.PowerPerPump.Quantity = data.Y.Quantity;
        pumpFormData.PowerPerPump.PreferredUnits = data.Y.PreferredUnits;
        pumpFormData.PowerPerPump.Value = data.Y.Value;
        pumpFormData.MaxGPMPerPump.Quantity = data.Z.Quantity;
        pumpFormData.MaxGPMPerPump.Value = data.Z.Value;
      }

      public void RemoveLastPumpDataItem()
      {
        if (GetNumDataItems() > 0) {
          PumpFormDataItems.Remove(PumpFormDataItems[PumpFormDataItems.Count-1]);
        }
      }

      public void TrimPumpDataItems(int maxItems)
      {
        // Rows are removed from the end until the count equals maxItems; with 5 rows and maxItems
        // 3 two rows go, and a count already at or below the limit removes nothing.
        for(int i = GetNumDataItems(); i > maxItems; i--) {
          PumpFormDataItems.Remove(PumpFormDataItems[PumpFormDataItems.Count - 1]);
        }
      }

      public void ExpandPumpDataItems(int minItems)
      {
        // Each added row copies the row before it; with 1 row and minItems 3, two copies of that
        // row are appended.
        for(int i = GetNumDataItems(); i < minItems; i++) {
          AddDefaultPumpDataItem();
        }
      }

    }

    /// <summary>
    /// The named properties return the same objects as X, Y and Z, so a write through either name
    /// changes the same value.
    /// </summary>
    public class PumpFormDataItem : TripletComm
    {
      public DoubleComm Qty
      {
        get { return X; }
      }

      public DoubleComm PowerPerPump
      {
        get { return Y; }
      }

      public DoubleComm MaxGPMPerPump
      {
        get { return Z; }
      }

    }

    public class PumpFormDataItemContainer : QuadCommListComm
    {
    }

}
