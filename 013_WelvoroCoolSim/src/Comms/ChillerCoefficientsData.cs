/*
 * Manages an ordered list of chiller coefficient items, each a PairComm whose X holds the value,
 * stored in this document container under the key ChillerCoefficientsDataItems. Every method
 * reaches the list through the ChillerCoefficientsDataItems property, so the constructor's Add
 * must have run first. The methods add, clear, count, read or overwrite items, trim the list from
 * its end, or pad it with copies of the last value.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Holds the coefficients data items of a chiller.
    /// </summary>
    public class ChillerCoefficientsData : ContainerOfDocuments
        {
        /// <summary>
        /// The container of coefficients data items.
        /// </summary>
        public ChillerCoefficientsDataItemContainer ChillerCoefficientsDataItems
            {
            // Casts the stored child on each access, so the entry under this key must be a
            // ChillerCoefficientsDataItemContainer or the cast throws.
            get { return (ChillerCoefficientsDataItemContainer)this["ChillerCoefficientsDataItems"]; }
            }

        /// <summary>
        /// Constructor
        /// </summary>
        public ChillerCoefficientsData()
            {
            this.Add("ChillerCoefficientsDataItems", new ChillerCoefficientsDataItemContainer());
            }

        [LaunchableMethod("Chiller ChillerCoefficients")]
        public void AddDataItem(ChillerCoefficientsDataItem dataItem)
            {
            ChillerCoefficientsDataItems.Add(dataItem);
            }

        [LaunchableMethod("Chiller ChillerCoefficients")]
        public void ClearAllData()
            {
            ChillerCoefficientsDataItems.ClearAll();
            }

        [LaunchableMethod("Chiller ChillerCoefficients")]
        public int GetNumDataItems()
            {
            return ChillerCoefficientsDataItems.Count;
            }

        /// <summary>
        /// Get the data item at the given index, or null if there is none.
        /// </summary>
        public virtual ChillerCoefficientsDataItem GetItem(int index)
            {
            // Only the upper bound is checked: an index at or past Count returns null, for example
            // index 6 on a six-item list.
            if (index < ChillerCoefficientsDataItems.Count)
                return (ChillerCoefficientsDataItem)ChillerCoefficientsDataItems[index];
            return null;
            }

        /// <summary>
        /// Add a data item copying the value of the last one (or zero).
        /// </summary>
        public ChillerCoefficientsDataItem AddDefaultChillerCoefficientsDataItem()
            {
            ChillerCoefficientsDataItem lastItem = null;
            // On an empty list there is no last item, so the new item starts at 0.0; otherwise it
            // copies the last value, e.g. three items ending in -0.0035 give a fourth holding
            // -0.0035.
            if (ChillerCoefficientsDataItems.Count > 0)
                lastItem = GetItem(ChillerCoefficientsDataItems.Count - 1);

            ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
            if (lastItem != null)
                item.CoefficientsVal.Value = lastItem.CoefficientsVal.Value;
            else
                item.CoefficientsVal.Value = 0.0;

            ChillerCoefficientsDataItems.Add(item);
            return item;
            }

        [LaunchableMethod("Chiller ChillerCoefficients")]
        public void AddChillerCoefficientsDataItem(List<PairComm> data)
            {
            // Only each pair's X is copied and Y is ignored; items are appended after any existing
            // ones rather than replacing them.
            for (int i = 0; i < data.Count; i++)
                {
                ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                item.CoefficientsVal.Value = data[i].X.Value;
                ChillerCoefficientsDataItems.Add(item);
                }
            }

        /// <summary>
        /// Overwrites only the coefficient (X) of an existing item; the index must lie within the
        /// current list.
        /// </summary>
        [LaunchableMethod("CRAC FanCurve")]
        public void SetChillerCoefficientsDataItem(int index, PairComm data)
            {
            ((ChillerCoefficientsDataItem)ChillerCoefficientsDataItems[index]).CoefficientsVal.Value = data.X.Value;
            }

        /// <summary>
        /// Remove the last data item.
        /// </summary>
        public void RemoveLastChillerCoefficientsDataItem()
            {
            // Does nothing on an empty list.
            if (GetNumDataItems() > 0)
                ChillerCoefficientsDataItems.Remove(ChillerCoefficientsDataItems[ChillerCoefficientsDataItems.Count - 1]);
            }

        [LaunchableMethod("Chiller ChillerCoefficients")]
        public void TrimChillerCoefficientsDataItems(int maxItems)
            {
            // Removes from the end until at most maxItems remain; 8 items with maxItems 6 loses
            // the last two, and a list already at or below maxItems is untouched.
            for (int count = GetNumDataItems(); count > maxItems; count--)
                ChillerCoefficientsDataItems.Remove(ChillerCoefficientsDataItems[ChillerCoefficientsDataItems.Count - 1]);
            }

        [LaunchableMethod("Chiller ChillerCoefficients")]
        public void ExpandChillerCoefficientsDataItems(int minItems)
            {
            // Appends default items until minItems exist; each copies the current last value, so
            // padding values 1.0 and 2.0 up to 4 items gives 1.0, 2.0, 2.0, 2.0.
            for (int count = GetNumDataItems(); count < minItems; count++)
                AddDefaultChillerCoefficientsDataItem();
            }
        }
    }
