/*
 * Shows an edit dialog for one parameter shared by a set of grid cells, then writes the entered
 * value back. Load reads "ParameterName" and "SelectedCells" from the context, resolves each
 * cell's Tag to a geometry object and fires "UploadAndShowDialog" with the label and an object
 * name. The view answers with an "ApplyData" command. applyData copies the value into every
 * selected cell, stores it as "UpdatedParameterValue", fires "Close" and, for "Name", renames and
 * refreshes each resolved object. m_selectedCells and m_UpdateObject are filled only by
 * populateData, so ApplyData needs a successful Load first.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Models
{
    internal class EditCommonParameterModel : ModelBase
    {
        #region Constructor

        public EditCommonParameterModel(ICommContext context) : base(context)
        {
        }
        #endregion

        #region Properties 

        string m_ParameterName;
        List<IGeometryComm> m_UpdateObject;
        DataTable m_dataTable;
        
        public List<DuplicateCell> m_selectedCells { get; set; }

        #endregion
        #region ModelBase Overrides
        /// <summary>
        /// Only "ApplyData" is acted on. Any exception, including a NullReferenceException when
        /// Load never filled the cell list, is reported through the "Messages" library and is not
        /// rethrown.
        /// </summary>
        public override void HandleCommandEvent(
        Controllers.IView sender,
        CommandEventArgs args)
        {
            try
            {
                if (args.CommandName == "ApplyData")
                {
                    applyData(args.Data);
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }
        /// <summary>
        /// The dialog event fires only when both context items have the expected types; otherwise
        /// Load does nothing. Any exception is replaced by a generic "Invalid Input Data"
        /// exception, so the original message and stack are not kept.
        /// </summary>
        public override void Load()
        {
            try
            {
                if (Context.GetDataItem("ParameterName") is string && Context.GetDataItem("SelectedCells") is List<DuplicateCell>)
                {
                    populateData();
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        #endregion;
        void populateData()
        {
            m_ParameterName = Context.GetDataItem("ParameterName") as string;
            Dictionary<string, object> tmpDict = new Dictionary<string, object>();
            tmpDict.Add("ParameterLable", m_ParameterName);
            var tmpArray = Context.GetDataItem("SelectedCells") as List<DuplicateCell>;
            m_UpdateObject = new List<IGeometryComm>();
            m_selectedCells = tmpArray;
            // Each loop pass overwrites name, so it ends as the last cell's object name. With an
            // empty list it stays "".
            string name = "";
            foreach (DuplicateCell myCell in tmpArray)
            {
                m_UpdateObject.Add(GuidComm.GetGuid<IGeometryComm>(myCell.Tag, Context));
                name = GuidComm.GetGuid<IGeometryComm>(myCell.Tag, Context).Name;
            }
            tmpDict.Add("ParameterName", name);
            CommandEventArgs args = CreateCommandEventArgs("UploadAndShowDialog", tmpDict);
            FireModelPropertyChanged(this, args);

        }

        /// <summary>
        /// Acts only when the field currently holds a non-null value. The field must be a
        /// DoubleComm for the cast to succeed. Numeric text is converted from the preferred unit to
        /// the base value using the field's Quantity. Non-numeric text is applied only when the
        /// property is "Name".
        /// </summary>
        void setProperty(IGeometryComm comm, string propertyName, string value)
        {
            if (comm.GetFieldValue<object>(propertyName) != null)
            {
                DoubleComm dblComm = (DoubleComm)comm[propertyName];
                string str = dblComm.Quantity;
                double val = 0;
                if (double.TryParse(value, out val))
                {

                    double outputVal = convertPreffredValuetoBaseValue(val, str);
                    dblComm.Value = outputVal;
                    return;
                }
                else if (propertyName == "Name")
                {
                    comm.Name = value;
                    return;
                }
            }

        }

        /// <summary>
        /// If either key is missing or not a string, it returns silently and the dialog is not
        /// closed. "Close" is fired before any objects are renamed.
        /// </summary>
        void applyData(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("ParameterLable") || (!(data["ParameterLable"] is string)))
                return;
            if (!data.ContainsKey("ParameterValue") || (!(data["ParameterValue"] is string)))
                return;

            var propertyName = data["ParameterLable"] as string;
            var propertyValue = (string)data["ParameterValue"];

            if (propertyName == "Name")
                propertyValue = paraAllignedName(propertyValue);

            foreach (DuplicateCell cell in m_selectedCells)
            {
                cell.Text = propertyValue.ToString();
            }
            Context.AddDataItem("UpdatedParameterValue", propertyValue);
            CommandEventArgs args = CreateCommandEventArgs("Close", data);
            FireModelPropertyChanged(this, args);
            if (propertyName != "Name")
                return;
            foreach (var updateobj in m_UpdateObject)
            {
                updateobj.Name = propertyValue;
                NotifyContainerChange("Renamed", updateobj);
            }
        }

        /// <summary>
        /// Only a "Renamed" change whose info is an IGeometryComm causes a RefreshObject call. Any
        /// other change is ignored.
        /// </summary>
        public void NotifyContainerChange(string change, object info)
        {
            if (change == "Renamed" && info is IGeometryComm)
                (info as IGeometryComm).RefreshObject(Context);
        }
    }
}
