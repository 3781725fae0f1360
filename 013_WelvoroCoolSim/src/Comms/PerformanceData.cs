/*
 * Stores a cooling unit's performance curve as a document: a method selector, a flowrate, a
 * thermostat temperature, three library flags and a container of data point items. Each
 * PerformanceDataItem holds five data slots, with slot 1 split into separate power, temperature
 * and drop fields. Which of those GetData(1) returns depends on the owning PerformanceData's
 * Method, which the item reads through Parent.Parent. Launchable methods add, overwrite, trim,
 * expand and clear points, and new default points are seeded from the last existing point. The
 * item container can create missing children by calling back into AddDefaultPerformanceDataItem,
 * and in PostContruct it deletes items whose slot 0 and slot 1 values are both zero.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

using Welvoro.RSFLib;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// The properties below look up their children by string, so the names passed to Add here must
    /// match those indexer keys exactly.
    /// </summary>
    public class PerformanceData : ContainerOfDocuments
    {
        #region Constructors, Properties and private data

        public PerformanceData()
        {
            Add(new IntegerComm { Name = "Method", Value = (int)PerformanceDataMethod.Cooling });
            Add("Flowrate", new DoubleComm { Quantity = "VolumeFlowRate", Value = 0.03776 });// 80 cfm
            Add("Thermostat Temperature", new DoubleComm { Quantity = "Temperature", PreferredUnits = "F", PreferredValue = 75 }); // Forces Preferred Units
            Add("Library Cooling Capacity Flag", new BoolComm());
            Add("Library Temperature Drop Flag", new BoolComm());
            Add("Library Supply Temperature Flag", new BoolComm());
            Add("Data Points", new PerformanceDataItemContainer());

            ContainerNotStoredInDB = false;
            // The comma-separated list names the three scalar settings exactly as they are added
            // above, so renaming one means changing both places.
            DatabaseOnlyFields = "Method,Flowrate,Thermostat Temperature";
        }
        public PerformanceDataMethod Method
        {
            // The method is kept in the "Method" IntegerComm child and this property is only a
            // typed view of it; items read it through Parent.Parent to pick their slot-1 field.
            get { return (PerformanceDataMethod)(int)PerformanceMethod.Value; }
            set { PerformanceMethod.Value = (int)value; }
        }
        [Browsable(false)]
        public IntegerComm PerformanceMethod { get { return (IntegerComm)this["Method"]; } }
        [Browsable(false)]
        public DoubleComm ThermostatTemperature { get { return (DoubleComm)this["Thermostat Temperature"]; } }
        [Browsable(false)]
        public DoubleComm Flowrate { get { return (DoubleComm)this["Flowrate"]; } }
        [Browsable(false)]
        public BoolComm LibraryCoolingCapacityFlag { get { return (BoolComm)this["Library Cooling Capacity Flag"]; } }
        [Browsable(false)]
        public BoolComm LibraryTemperatureDropFlag { get { return (BoolComm)this["Library Temperature Drop Flag"]; } }
        [Browsable(false)]
        public BoolComm LibrarySupplyTemperatureFlag { get { return (BoolComm)this["Library Supply Temperature Flag"]; } }
        [Browsable(false)]
        public PerformanceDataItemContainer DataPoints { get { return (PerformanceDataItemContainer)this["Data Points"]; } }

        #endregion
        #region Global public methods

        [LaunchableMethod("CRAC Performance")]
        public void ClearAllData()
        {
            DataPoints.Clear<PerformanceDataItem>();
        }
        [LaunchableMethod("CRAC Performance")]
        public int GetNumDataPoints()
        {
            List<PerformanceDataItem> items = GetItems();
            return items.Count;
        }
        public virtual List<PerformanceDataItem> GetItems()
        {
            // Returns the PerformanceDataItem children of the Data Points container in container
            // order, and every index-based method here relies on that order.
            return DataPoints.GetCommChildren<PerformanceDataItem>(false);
        }
        public virtual PerformanceDataItem GetItem(int index)
        {
            List<PerformanceDataItem> items = GetItems();
            // An index at or past the item count yields null instead of throwing; for example,
            // with 3 items GetItem(3) returns null.
            if (index < items.Count)
                return items[index];
            else
                return null;
        }

        /// <summary>
        /// Appends a point whose values continue from the last existing point, or uses fixed
        /// starting values when there is none. ExpandPerformanceDataItems and the container's
        /// automatic creation both rely on it, and it returns the item after adding it.
        /// </summary>
        [LaunchableMethod("CRAC Performance")]
        public PerformanceDataItem AddDefaultPerformanceDataItem()
        {
            PerformanceDataItem prevData =  null;
            // prevData stays null when the container is empty, and that selects the fixed defaults
            // in each branch below.
            if (DataPoints.Count > 0)
                prevData = GetItem(DataPoints.Count - 1);

            PerformanceDataItem newData = new PerformanceDataItem();
            // The new item has no parent yet, so its Data1 getter cannot read the method from
            // Parent.Parent; setting Method here makes GetData(1) return the field for this
            // method.
            newData.Method = this.Method;

            if(prevData!=null)
            {
                newData.GetData(0).PreferredUnits = prevData.GetData(0).PreferredUnits;
                // Keeps the previous point's units and adds 2.78 to its stored Value; for example,
                // a previous slot-0 Value of 297.0 gives 299.78.
                newData.GetData(0).Value = prevData.GetData(0).Value + 2.78f;
            }
            else
            {
                newData.GetData(0).PreferredUnits = "F";
                newData.GetData(0).PreferredValue = 75;
            }
            
            // Slot-1 defaults depend on the method. Cooling keeps the previous point's units with
            // a fixed Value, while Temperature and TemperatureDrop always take fixed preferred
            // values in F whether or not a previous point exists.
            if (newData.Method == PerformanceDataMethod.Cooling)
            {
                if(prevData != null)
                {
                    newData.GetData(1).PreferredUnits = prevData.GetData(1).PreferredUnits;
                    newData.GetData(1).Value = 21900.0;
                }
                else
                {
                    newData.GetData(1).PreferredUnits = "kW";
                    newData.GetData(1).PreferredValue = 20;
                }
            }
            else if(newData.Method == PerformanceDataMethod.Temperature)
            {
                newData.GetData(1).PreferredUnits = "F";
                newData.GetData(1).PreferredValue = 80;
            }
            else if(newData.Method == PerformanceDataMethod.TemperatureDrop)
            {
                newData.GetData(1).PreferredUnits = "F";
                newData.GetData(1).PreferredValue = 20;
            }


            // When a previous point exists, slots 2 and 3 follow the same pattern as slots 0 and
            // 1: an offset Value for one and a fixed Value for the other.
            if (prevData != null)
            {
                newData.GetData(2).PreferredUnits = prevData.GetData(2).PreferredUnits;
                newData.GetData(2).Value = prevData.GetData(2).Value + 2.78f;
                newData.GetData(3).PreferredUnits = prevData.GetData(3).PreferredUnits;
                newData.GetData(3).Value = 21900.0;
            }
            else
            {
                newData.GetData(0).PreferredUnits = "F";
                newData.GetData(0).PreferredValue = 75;
                newData.GetData(3).PreferredUnits = "kW";
                newData.GetData(3).PreferredValue = 2;
            }
            // Slot 4 always gets 20 in F, with or without a previous point.
            newData.GetData(4).PreferredUnits = "F";
            newData.GetData(4).PreferredValue = 20.0;

            // The item is added only after all its values are set, so it gets its parent last.
            DataPoints.Add(newData);
            return newData;
        }
        /// <summary>
        /// Copies quantity, preferred units and value pairwise into a new item's slots. data[i]
        /// maps to GetData(i), so index 1 lands in whichever slot-1 field the current method
        /// selects.
        /// </summary>
        [LaunchableMethod("CRAC Performance")]
        public void AddPerformanceDataItem(List<DoubleComm> data)
        {
            PerformanceDataItem newData = new PerformanceDataItem();
            DataPoints.Add(newData);

            for (int i = 0; i < data.Count; i++)
            {
                newData.GetData(i).Quantity = data[i].Quantity;
                newData.GetData(i).PreferredUnits = data[i].PreferredUnits;
                newData.GetData(i).Value = data[i].Value;
            }
        }

        /// <summary>
        /// Overwrites the slots of the existing point at index with the given values, using the
        /// same slot mapping as AddPerformanceDataItem.
        /// </summary>
        [LaunchableMethod("CRAC Performance")]
        public void SetPerformanceDataItem(int index, List<DoubleComm> data)
        {
            PerformanceDataItem newData = (PerformanceDataItem)DataPoints[index];
            DataPoints.Add(newData);

            for (int i = 0; i < data.Count; i++)
            {
                newData.GetData(i).Quantity = data[i].Quantity;
                newData.GetData(i).PreferredUnits = data[i].PreferredUnits;
                newData.GetData(i).Value = data[i].Value;
            }
        }

        [LaunchableMethod("CRAC Performance")]
        public void RemoveLastPerformanceDataItem()
        {
            // Does nothing on an empty container; otherwise it removes the child at the highest
            // index.
            if (GetNumDataPoints() > 0)
                DataPoints.Remove(DataPoints[DataPoints.Count - 1]);
        }
        [LaunchableMethod("CRAC Performance")]
        public void TrimPerformanceDataItems(int maxItems)
        {
            List<PerformanceDataItem> items = GetItems();

            // Removes from the end of the item list backwards until the count equals maxItems. For
            // example, 5 items and maxItems 3 removes items[4] and then items[3], and a maxItems
            // at or above the count removes nothing.
            for (int i = items.Count ; i > maxItems ; i--)
                items[i-1].RemoveFromParent();
        }
        [LaunchableMethod("CRAC Performance")]
        public void ExpandPerformanceDataItems(int minItems)
        {
            // Each call appends one default point that continues from the current last one. For
            // example, 2 points and minItems 4 adds two points, and the second is seeded from the
            // first one added.
            for (int i = GetNumDataPoints(); i < minItems; i++)
                AddDefaultPerformanceDataItem();
        }
        #endregion
    }
    /// <summary>
    /// One performance point with five logical slots; slot 1 is stored as three separate fields and
    /// is exposed through Data1 and GetData(1) according to the method.
    /// </summary>
    public class PerformanceDataItem : DocumentComm
    {
        #region Constructors, Properties and private data

        public PerformanceDataItem()
        {
            ContainerNotStoredInDB = false;
            List<string> ds = new List<string>();
            // Builds the children in the order Data 0, Data 1 Power, Data 1 Temperature, Data 1
            // Drop, Data 2, Data 3, Data 4, all starting at 0, and collects their names for
            // DatabaseOnlyFields.
            for (int i = 0; i < 5; i++)
            {
                DoubleComm dblComm = new DoubleComm(0);
                string dataType = string.Format("Data {0}", i);
                switch (i)
                {
                    case 0: dblComm.Quantity = "Temperature"; break;
                    // Slot 1 adds its power and temperature fields directly, then renames the
                    // loop's own field to "Data 1 Drop" so that it becomes the
                    // relative-temperature variant added after the switch.
                    case 1:
                        DoubleComm powerComm = new DoubleComm(0) { Quantity = "Power", Name = dataType + " Power" };
                        Add(powerComm);
                        ds.Add(powerComm.Name);                                                                     //"Data 1 Power"
                        DoubleComm temperatureComm = new DoubleComm(0) { Quantity = "Temperature", Name = dataType + " Temperature" };
                        Add(temperatureComm);
                        ds.Add(temperatureComm.Name);
                        dataType += " Drop";
                        dblComm.Quantity = "RelativeTemperature";
                        break;
                    case 2: dblComm.Quantity = "Temperature"; break;
                    case 3: dblComm.Quantity = "Power"; break;
                    case 4: dblComm.Quantity = "RelativeTemperature"; break;
                }
                Add(dataType, dblComm);
                ds.Add(dataType);
            }
            DatabaseOnlyFields = StringUtilities.JoinByComma(ds);
        }

        /// <summary>
        /// Holds the method for items without a PerformanceData grandparent; Data1 overwrites it
        /// from the grandparent whenever one is present.
        /// </summary>
        private PerformanceDataMethod m_lastMethod;
        public PerformanceDataMethod Method
        {
            get { return m_lastMethod; }
            set { m_lastMethod = value; }
        }
        public DoubleComm Data0
        {
            get { return (DoubleComm)this["Data 0"]; }
        }
        public DoubleComm Data1
        {
            get {
                // Because of the grandparent check, Data1 follows the owning PerformanceData's
                // current Method on every read. Switching the method there changes which stored
                // field slot 1 shows, without moving any values.
                if (Parent != null && Parent.Parent is PerformanceData)
                    m_lastMethod = ((PerformanceData)Parent.Parent).Method;
                if (m_lastMethod == PerformanceDataMethod.Cooling)
                    return (DoubleComm)this["Data 1 Power"];
                if (m_lastMethod == PerformanceDataMethod.Temperature)
                    return (DoubleComm)this["Data 1 Temperature"];
                if (m_lastMethod == PerformanceDataMethod.TemperatureDrop)
                    return (DoubleComm)this["Data 1 Drop"];
                // Any method value other than the three handled here returns null, and GetData(1)
                // passes that null on.
                return null;
            }
        }
        public DoubleComm Data2
        {
            get { return (DoubleComm)this["Data 2"]; }
        }
        public DoubleComm Data3
        {
            get { return (DoubleComm)this["Data 3"]; }
        }
        public DoubleComm Data4
        {
            get { return (DoubleComm)this["Data 4"]; }
        }

        /// <summary>
        /// Direct accessors to each slot-1 field that work regardless of the method.
        /// </summary>
        public DoubleComm Data1Temperature
        {
            get { return (DoubleComm)this["Data 1 Temperature"]; }
        }
        public DoubleComm Data1Power
        {
            get { return (DoubleComm)this["Data 1 Power"]; }
        }
            public DoubleComm Data1Drop
        {
            get { return (DoubleComm)this["Data 1 Drop"]; }
        }

        #endregion

        /// <summary>
        /// Slot 1 goes through the method-aware Data1; any other index is looked up by the name
        /// "Data {index}".
        /// </summary>
        public DoubleComm GetData(int index)
        {
            if (index == 1)
                return Data1;
            return (DoubleComm)this[string.Format("Data {0}", index)];
        }
    }
    /// <summary>
    /// Holds the PerformanceDataItem points and can create a missing child automatically through
    /// its PerformanceData parent.
    /// </summary>
    public class PerformanceDataItemContainer : ContainerOfDocuments
    {
        #region Constructors

        public PerformanceDataItemContainer()
        {
            CanCreateChildAutomatically = true;
            ContainerNotStoredInDB = false;
            IgnoreNamesDuringMerge = true;
            RemoveUnmatchedDuringMerge = true;
        }

        public override void PostContruct(ICommContext context)
        {
            base.PostContruct(context);

            // Remove any empty entries.  The container creates a new data item automatically
            // whenever one doesn't already exist for a given index, and such items may never
            // actually get filled in.  Without this they would proliferate.
            List<PerformanceDataItem> items = GetCommChildren<PerformanceDataItem>(false);
            // Names are collected first and removed in a second loop; inserting each at the front
            // makes that loop run in reverse of child order.
            List<string> names = new List<string>();
            // An item counts as empty when Data0 and the method-selected Data1 both hold 0, so the
            // other two slot-1 fields are not checked.
            foreach (PerformanceDataItem item in items)
                if (item.Data0.Value == 0 && item.Data1.Value == 0)
                    names.Insert(0, item.Name);
            foreach (string name in names)
                Remove(this[name]);
        }
        #endregion
        #region Overrides
        protected override bool isAddableObject(ICommBase itemComm)
        {
            if (itemComm is IContainerOfDocuments)
                return true;
            foreach (string dt in m_documentTypes)
                if (CommFactory.IsOfType(itemComm.GetType(), dt))
                    return true;
            return true;
        }

        protected override ICommBase getAutoGeneratedObject(ICommContext context)
        {
            // Delegates to AddDefaultPerformanceDataItem, which creates the item, adds it to this
            // container and then returns it; without a PerformanceData parent no child is
            // generated.
            if (Parent is PerformanceData)
                return ((PerformanceData)Parent).AddDefaultPerformanceDataItem();
            return null;
        }
        #endregion
    }
}
