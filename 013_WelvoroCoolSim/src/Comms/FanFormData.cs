/*
 * Holds an ordered list of fan entries, each a triplet whose X is the fan count, Y the power per
 * fan and Z the maximum cfm per fan, kept in a child container under the key "FanFormDataItems".
 * Entries are appended from TripletComm lists, overwritten by index, appended as defaults copying
 * the last entry, and trimmed or padded at the end of the list. Of the three values only power
 * carries preferred units here.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;


namespace Welvoro.CoolSim.Comms
{
    public class FanFormData : ContainerOfDocuments
    {
        public FanFormDataItemContainer FanFormDataItems { get { return (FanFormDataItemContainer)this["FanFormDataItems"]; } }
        /// <summary>
        /// Registers the empty item container under the key the property reads, so the list exists
        /// from construction on.
        /// </summary>
        public FanFormData()
            : base()
        {
            this.Add("FanFormDataItems", new FanFormDataItemContainer());
        }

        public void AddDataItem(FanFormDataItem dataItem)
        {
            this.FanFormDataItems.Add(dataItem);
        }

        public void ClearAllData()
        {
            this.FanFormDataItems.ClearAll();
        }

        public int GetNumDataItems()
        {
            return FanFormDataItems.Count;
        }
        
        public virtual FanFormDataItem GetItem(int index)
        {
            // An index at or past Count yields null rather than an item.
            if (index < FanFormDataItems.Count)
            {
                return (FanFormDataItem)FanFormDataItems[index];
            }
            else
                return null;
        }

        public FanFormDataItem AddDefaultFanDataItem()
        {
            FanFormDataItem fan = null;

            // A non-empty list seeds the new fan from the last entry: count and max cfm copy only
            // their values, power copies units and value, and no Quantity is copied.
            if (this.FanFormDataItems.Count > 0)
                fan = GetItem(this.FanFormDataItems.Count - 1);

            FanFormDataItem newFan = new FanFormDataItem();

            if (fan != null)
            {
                newFan.Qty.Value = fan.Qty.Value;
                newFan.PowerPerFan.PreferredUnits = fan.PowerPerFan.PreferredUnits;
                newFan.PowerPerFan.Value = fan.PowerPerFan.Value;
                newFan.MaxCFMPerFan.Value = fan.MaxCFMPerFan.Value;
            }
            else
            {
                // An empty list starts from zero fans, zero power in hp and zero max cfm.
                newFan.Qty.Value = 0.0;
                newFan.PowerPerFan.PreferredUnits = "hp";
                newFan.PowerPerFan.Value = 0.0;
                newFan.MaxCFMPerFan.Value = 0.0;
            }

            this.FanFormDataItems.Add(newFan);
            return newFan;
        }

        public void AddFanDataItem(List<TripletComm> data)
        {
            // Each triplet becomes a new entry appended in order; Quantity and Value are taken for
            // all three fields, preferred units only for power.
            for (int i = 0; i < data.Count; i++)
            {
                FanFormDataItem newFan = new FanFormDataItem();
                newFan.Qty.Quantity = data[i].X.Quantity;
                newFan.Qty.Value = data[i].X.Value;
                newFan.PowerPerFan.Quantity = data[i].Y.Quantity;
                newFan.PowerPerFan.PreferredUnits = data[i].Y.PreferredUnits;
                newFan.PowerPerFan.Value = data[i].Y.Value;
                newFan.MaxCFMPerFan.Quantity = data[i].Z.Quantity;
                newFan.MaxCFMPerFan.Value = data[i].Z.Value;

                this.FanFormDataItems.Add(newFan);
            }
        }

        public void SetFanDataItem(int index, TripletComm data)
        {
            // Changes the entry at index in place with the same field mapping as AddFanDataItem;
            // the index is passed straight to the container's indexer.
            FanFormDataItem fan = (FanFormDataItem)this.FanFormDataItems[index];
            fan.Qty.Quantity = data.X.Quantity;
            fan.Qty.Value = data.X.Value;
            fan.PowerPerFan.Quantity = data.Y.Quantity;
            fan.PowerPerFan.PreferredUnits = data.Y.PreferredUnits;
            fan.PowerPerFan.Value = data.Y.Value;
            fan.MaxCFMPerFan.Quantity = data.Z.Quantity;
            fan.MaxCFMPerFan.Value = data.Z.Value;
        }

        public void RemoveLastFanCurveDataItem()
        {
            // An empty list is left unchanged.
            if (this.GetNumDataItems() > 0)
            {
                this.FanFormDataItems.Remove(this.FanFormDataItems[this.FanFormDataItems.Count - 1]);
            }
        }

        public void TrimFanDataItems(int maxItems)
        {
            // Removes from the end until the size is maxItems, e.g. 4 entries trimmed to 1 drops
            // three.
            for (int i = this.GetNumDataItems(); i > maxItems; i--)
            {
                this.FanFormDataItems.Remove(this.FanFormDataItems[this.FanFormDataItems.Count - 1]);
            }
        }

        public void ExpandFanDataItems(int minItems)
        {
            // Pads to minItems with defaults; each copies the current last entry, so the padding
            // repeats the last fan's values.
            for (int i = this.GetNumDataItems(); i < minItems; i++)
            {
                this.AddDefaultFanDataItem();
            }
        }
    }


    /// <summary>
    /// Qty, PowerPerFan and MaxCFMPerFan expose the triplet's X, Y and Z directly, so setting them
    /// edits the triplet itself.
    /// </summary>
    public class FanFormDataItem : TripletComm
    {
        //-- local convenience variables
        public DoubleComm Qty { get { return this.X; } }
        public DoubleComm PowerPerFan { get { return this.Y; } }
        public DoubleComm MaxCFMPerFan { get { return this.Z; } }


        public FanFormDataItem()
            : base()
        {
        }
    }
    public class FanFormDataItemContainer : QuadCommListComm
    {
        public FanFormDataItemContainer()
            : base()
        {
        }
    }
}
