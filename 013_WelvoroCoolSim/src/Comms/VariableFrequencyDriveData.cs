/*
 * Manages a list of drive data rows kept in one child container, which every method reaches
 * through the typed accessor. Rows can be added, set, cleared, counted, trimmed and expanded,
 * always working from the end of the list. Expansion reuses AddDefaultVFDDataItem, so new rows
 * copy the current last row, and DuplicateData builds a separate instance holding copies of the
 * row values.
 */
using System.Collections.Generic;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Comms
{
    public class VariableFrequencyDriveData : ContainerOfDocuments
    {
        /// <summary>
        /// Picks the PreTempUnit units given to a default row when the list is empty.
        /// </summary>
        private SensorType m_sensorType;
        public VariableFrequencyDriveDataItemContainer VariableFrequencyDriveDataItems
            => (VariableFrequencyDriveDataItemContainer) this["VariableFrequencyDriveDataItems"];

        public VariableFrequencyDriveData()
        {
            Add("VariableFrequencyDriveDataItems", new VariableFrequencyDriveDataItemContainer());
        }

        #region Launchable Methods

        [LaunchableMethod("CRAC VariableFrequencyDrive")]
        public void AddDataItem(VariableFrequencyDriveDataItem dataItem)
        {
            VariableFrequencyDriveDataItems.Add(dataItem);
        }

        [LaunchableMethod("CRAC VariableFrequencyDrive")]
        public void ClearAllData()
        {
            VariableFrequencyDriveDataItems.ClearAll();
        }

        [LaunchableMethod("CRAC VariableFrequencyDrive")]
        public int GetNumDataItems()
        {
            return VariableFrequencyDriveDataItems.Count;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// An index at or past Count yields null instead of throwing.
        /// </summary>
        public VariableFrequencyDriveDataItem GetItem(int index)
        {
            if (index >= VariableFrequencyDriveDataItems.Count)
            {
                return null;
            }
            return (VariableFrequencyDriveDataItem)VariableFrequencyDriveDataItems[index];
        }

        public VariableFrequencyDriveDataItem AddDefaultVFDDataItem()
        {
            VariableFrequencyDriveDataItem item = null;
            // When rows exist, the new row copies the last row's units and values, so repeated
            // additions repeat that row.
            if (VariableFrequencyDriveDataItems.Count > 0)
            {
                item = GetItem(VariableFrequencyDriveDataItems.Count - 1);
            }
            VariableFrequencyDriveDataItem dataRow = new VariableFrequencyDriveDataItem();
            if (item != null)
            {
                dataRow.PreTempUnit.PreferredUnits = item.PreTempUnit.PreferredUnits;
                dataRow.PreTempUnit.Value = item.PreTempUnit.Value;
                dataRow.FlowRate.PreferredUnits = item.FlowRate.PreferredUnits;
                dataRow.FlowRate.Value = item.FlowRate.Value;
            }
            else
            {
                // With an empty list, the sensor type sets Pa or K at zero. Any other sensor type
                // leaves PreTempUnit as created, while FlowRate is always set to zero cfm.
                if (m_sensorType == SensorType.PressureType)
                {
                    dataRow.PreTempUnit.PreferredUnits = "Pa";
                    dataRow.PreTempUnit.Value = 0.0;
                }
                else if (m_sensorType == SensorType.TemperatureType)
                {
                    dataRow.PreTempUnit.PreferredUnits = "K";
                    dataRow.PreTempUnit.Value = 0.0;
                }
                dataRow.FlowRate.PreferredUnits = "cfm";
                dataRow.FlowRate.Value = 0.0;
            }
            VariableFrequencyDriveDataItems.Add(dataRow);
            return dataRow;
        }
        [LaunchableMethod("CRAC VariableFrequencyDrive")]
        public void AddVFDDataItem(List<TripletComm> data)
        {
            // Each triplet becomes one appended row: X fills PreTempUnit and Y fills FlowRate,
            // copying quantity, units and value. Z is not read, and an empty list adds nothing.
            for (int i = 0; i < data.Count; i++)
            {
                VariableFrequencyDriveDataItem dataItemComm = new VariableFrequencyDriveDataItem();
                dataItemComm.PreTempUnit.Quantity = data[i].X.Quantity;
                dataItemComm.PreTempUnit.PreferredUnits = data[i].X.PreferredUnits;
                dataItemComm.PreTempUnit.Value = data[i].X.Value;
                dataItemComm.FlowRate.Quantity = data[i].Y.Quantity;
                dataItemComm.FlowRate.PreferredUnits = data[i].Y.PreferredUnits;
                dataItemComm.FlowRate.Value = data[i].Y.Value;
                VariableFrequencyDriveDataItems.Add(dataItemComm);
            }
        }

        [LaunchableMethod("CRAC VariableFrequencyDrive")]
        public void SetVFDDataItem(int index, TripletComm data)
        {
            // Overwrites an existing row in place from the triplet's X and Y, ignoring Z. The
            // index is passed straight to the container.
            VariableFrequencyDriveDataItem item = (VariableFrequencyDriveDataItem)VariableFrequencyDriveDataItems[index];
            item.PreTempUnit.Quantity = data.X.Quantity;
            item.PreTempUnit.PreferredUnits = data.X.PreferredUnits;
            item.PreTempUnit.Value = data.X.Value;
            item.FlowRate.Quantity = data.Y.Quantity;
            item.FlowRate.PreferredUnits = data.Y.PreferredUnits;
            item.FlowRate.Value = data.Y.Value;
        }
        public void RemoveLastVFDDataItem()
        {
            // Does nothing when the list is empty.
            if(this.GetNumDataItems() > 0)
            {
                VariableFrequencyDriveDataItems.Remove(VariableFrequencyDriveDataItems[VariableFrequencyDriveDataItems.Count - 1]);
            }
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void TrimVFDDataItems(int maxItems)
        {
            // Removes rows from the end until at most maxItems remain. For example, 5 rows with
            // maxItems 3 takes two removals and leaves the first three rows.
            for (int i = GetNumDataItems(); i > maxItems; i--)
            {
                VariableFrequencyDriveDataItems.Remove(VariableFrequencyDriveDataItems[VariableFrequencyDriveDataItems.Count - 1]);
            }
        }

        [LaunchableMethod("CRAC FanCurve")]
        public void ExpandVFDDataItems(int minItems)
        {
            // Appends default rows until minItems exist. For example, 2 rows with minItems 5 adds
            // three rows, each copying the row before it.
            for (int i = GetNumDataItems(); i < minItems; i++)
            {
                AddDefaultVFDDataItem();
            }
        }

        #endregion

        public VariableFrequencyDriveData DuplicateData()
        {
            VariableFrequencyDriveData retValue = new VariableFrequencyDriveData();
            // Entries that are not drive data items are skipped. Each copy comes from Duplicate,
            // which carries values but not units or quantities.
            for (int i = 0; i < VariableFrequencyDriveDataItems.Count; i++)
            {
                var dataItem = VariableFrequencyDriveDataItems[i] as VariableFrequencyDriveDataItem;
                if (dataItem != null)
                {
                    VariableFrequencyDriveDataItem dataItemDup = dataItem.Duplicate();
                    retValue.VariableFrequencyDriveDataItems.Add(dataItemDup);
                }
            }
            return retValue;
        }
    }
}
