/*
 * Holds an ordered list of fan curve points, each a pair whose X is the pressure jump and whose Y
 * is the flow rate, kept in a child container stored under the key "FanCurveDataItems". Callers
 * append points from PairComm lists, overwrite one by index, append defaults that copy the last
 * point, and trim or pad the list to a size. Growth and shrinkage both happen at the end, so
 * earlier points keep their indices.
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
    public class FanCurveData : ContainerOfDocuments
    {
        /// <summary>
        /// Reads back the child the constructor stores under this key and casts it; the other
        /// members reach the list only through this property.
        /// </summary>
        public FanCurveDataItemContainer FanCurveDataItems { get { return (FanCurveDataItemContainer)this["FanCurveDataItems"]; } }
        public FanCurveData()
        {
            this.Add("FanCurveDataItems",new FanCurveDataItemContainer());
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void AddDataItem(FanCurveDataItem dataItem)
        {
            this.FanCurveDataItems.Add(dataItem);
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void ClearAllData()
        {
            this.FanCurveDataItems.ClearAll();
        }

        [LaunchableMethod("CRAC FanCurve")]
        public int GetNumDataItems()
        {
            return FanCurveDataItems.Count;
        }
        
        /// <summary>
        /// Returns null instead of reading when index is at or past the end, e.g. index 3 on a
        /// 3-item list; AddDefaultFanCurveDataItem only asks for Count - 1.
        /// </summary>
        public virtual FanCurveDataItem GetItem(int index)
        {
            if (index < FanCurveDataItems.Count)
            {
                return (FanCurveDataItem)FanCurveDataItems[index];
            }
            else
                return null;
        }

        public FanCurveDataItem AddDefaultFanCurveDataItem()
        {
            FanCurveDataItem curve = null;

            // With a non-empty list the new point copies the last point's units and value, but not
            // its Quantity, so repeated adds extend the curve with the same numbers.
            if (this.FanCurveDataItems.Count>0)
                curve = GetItem(this.FanCurveDataItems.Count-1);

            FanCurveDataItem newCurve = new FanCurveDataItem();

            if (curve != null)
            {
                newCurve.PressureJump.PreferredUnits = curve.PressureJump.PreferredUnits;
                newCurve.PressureJump.Value = curve.PressureJump.Value;
                newCurve.FlowRate.PreferredUnits = curve.FlowRate.PreferredUnits;
                newCurve.FlowRate.Value = curve.FlowRate.Value;
            }
            else
            {
                // An empty list starts from zero pressure in Pa and zero flow in cfm.
                newCurve.PressureJump.PreferredUnits = "Pa";
                newCurve.PressureJump.Value = 0.0;
                newCurve.FlowRate.PreferredUnits = "cfm";
                newCurve.FlowRate.Value = 0.0;
            }

            this.FanCurveDataItems.Add(newCurve);
            return newCurve;
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void AddFanCurveDataItem(List<PairComm> data)
        {
            // Each pair becomes a new item appended in list order, X going to pressure jump and Y
            // to flow rate; an empty list adds nothing.
            for (int i = 0; i < data.Count; i++)
            {
                FanCurveDataItem newCurve = new FanCurveDataItem();
                newCurve.PressureJump.Quantity = data[i].X.Quantity;
                newCurve.PressureJump.PreferredUnits = data[i].X.PreferredUnits;
                newCurve.PressureJump.Value = data[i].X.Value;
                newCurve.FlowRate.Quantity = data[i].Y.Quantity;
                newCurve.FlowRate.PreferredUnits = data[i].Y.PreferredUnits;
                newCurve.FlowRate.Value = data[i].Y.Value;

                this.FanCurveDataItems.Add(newCurve);
            }
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void SetFanCurveDataItem(int index, PairComm data)
        {
            // Overwrites the existing item in place; index goes straight to the container's
            // indexer with no range check of its own.
            FanCurveDataItem curve = (FanCurveDataItem)this.FanCurveDataItems[index];
            curve.PressureJump.Quantity = data.X.Quantity;
            curve.PressureJump.PreferredUnits = data.X.PreferredUnits;
            curve.PressureJump.Value = data.X.Value;
            curve.FlowRate.Quantity = data.Y.Quantity;
            curve.FlowRate.PreferredUnits = data.Y.PreferredUnits;
            curve.FlowRate.Value = data.Y.Value;
        }

        public void RemoveLastFanCurveDataItem()
        {
            if (this.GetNumDataItems() > 0)
            {
                this.FanCurveDataItems.Remove(this.FanCurveDataItems[this.FanCurveDataItems.Count - 1]);
            }
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void TrimFanCurveDataItems(int maxItems)
        {
            // Counts down from the current size removing the last item each pass, so a 5-item list
            // trimmed to 3 loses its last two; a maxItems at or above the size removes nothing.
            for (int i = this.GetNumDataItems(); i > maxItems; i--)
            {
                this.FanCurveDataItems.Remove(this.FanCurveDataItems[this.FanCurveDataItems.Count - 1]);
            }
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void ExpandFanCurveDataItems(int minItems)
        {
            // Appends defaults until the size reaches minItems; since each default copies the
            // current last item, padding a 2-item list to 4 adds two copies of the second point's
            // values.
            for (int i = this.GetNumDataItems(); i < minItems; i++)
            {
                this.AddDefaultFanCurveDataItem();
            }
        }
    }


    /// <summary>
    /// PressureJump and FlowRate are views of the pair's X and Y rather than separate storage, so
    /// writing either changes the pair.
    /// </summary>
    public class FanCurveDataItem : PairComm
    {
        //-- local convenience variables
        public DoubleComm PressureJump { get { return this.X; } }
        public DoubleComm FlowRate { get { return this.Y; } }


        public FanCurveDataItem()
            : base()
        {
        }
    }

    public class FanCurveDataItemContainer : PairCommListComm
    {
        public FanCurveDataItemContainer()
            : base()
        {
        }
    }
}
