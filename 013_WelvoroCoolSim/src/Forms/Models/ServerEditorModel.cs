/*
 * Backs a server editor dialog. Load checks that the context's "Component" item is a ServerBase,
 * and populateData packs its name, height and colour, plus heat load, temperature rise, flow rate
 * and heat reject for a Server, into a "LoadAndShowDialog" event. The view then sends commands
 * back through HandleCommandEvent: "RefreshData" recomputes the flow rate and echoes it,
 * "UpdateData" writes the edits to the component and closes, and "Close" only closes. populateData
 * sets m_ServerBase and m_ServerType, which both data handlers read, so Load must run before any
 * command arrives.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Forms.Models
{
    public class ServerEditorModel : ModelBase
    {
        public ServerEditorModel(ICommContext context)
            : base(context)
        {
        }

        /// <summary>
        /// Unknown command names fall through and are ignored. An exception from a handler, such as
        /// a missing key, a wrong cast or an unparsable number, is shown in an error box instead of
        /// reaching the caller.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateData":
                        updateData(args.Data);
                        break;
                    case "Close":
                        close();
                        break;
                    case "RefreshData":
                        refreshData(args.Data);
                        break;
                }
            }
            catch (Exception e)
            {
                Welvoro.Comm.Gui.UtilityControls.DaylightMessageBox.Show("The server editor ran into a problem.\n" + e.Message, "Server",
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// An empty name fires "InValid" but does not stop the flow-rate calculation below. A
        /// non-empty name is stored as typed, whereas updateData aligns it first.
        /// </summary>
        private void refreshData(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ServerName"))
            {
                if (data["ServerName"] is string)
                {

                    string serverName = (string)data["ServerName"];
                    if (serverName == "")
                    {
                        CommandEventArgs cmd = CreateCommandEventArgs("InValid", new Dictionary<string, object>());
                        FireModelPropertyChanged(this, cmd);
                    }
                    else
                    {
                        m_ServerBase.Name = serverName;
                    }
                }
            }

            if (m_ServerType == ServerType.Server && m_ServerBase is Server)
            {
                // Once the Server branch is entered, "HeatReject" must be present as a string, or
                // the cast or lookup throws into HandleCommandEvent's handler. An empty string
                // counts as 0.
                string heatRejectstr = (string)data["HeatReject"];
                double heatReject = 0;
                if (heatRejectstr.Length != 0)
                {
                    heatReject = double.Parse(heatRejectstr);
                }
                if ((data["HeatLoad"] is double) && (data["ExpectedTemperatureRise"] is double) && (data["FlowRate"] is double))
                {
                    double heatLoad = (double)data["HeatLoad"];
                    double expectedTemRice = (double)data["ExpectedTemperatureRise"];
                    double flowRate = (double)data["FlowRate"];
                    // Room density times the specific-heat constant gives heat capacity per unit
                    // volume, so the division below yields a volume flow.
                    double specificHeat = ((CoolSimDoc)Context.CurrentRootDocument).GetRoom().Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value;
                    // Subtracts the percentage of heat rejected to liquid from the load, then
                    // divides by capacity times rise. A zero load or rise gives 0 and avoids
                    // dividing by zero. Example: load 1000, reject 20, capacity 1200, rise 10
                    // gives (1000 − 200) / 12000 = 0.066667.
                    flowRate = heatLoad == 0 || expectedTemRice == 0 ? 0 : Math.Round((heatLoad - (heatLoad / 100.0 * heatReject)) / (specificHeat * expectedTemRice), 6);
                    flowRate = Math.Round(flowRate, 6);
                    // The caller's dictionary is changed in place and sent back whole as the
                    // "RefreshData" payload.
                    data["FlowRate"] = flowRate;
                    CommandEventArgs cmd = CreateCommandEventArgs("RefreshData", data);
                    FireModelPropertyChanged(this, cmd);
                }
            }
        }

        private ServerBase m_ServerBase;
        private ServerType m_ServerType;

        /// <summary>
        /// If the component is not a ServerBase, nothing is fired and no dialog opens. Any failure
        /// while populating is rethrown with only the generic "Invalid Input Data" message.
        /// </summary>
        public override void Load()
        {
            try
            {
                if (Context.GetDataItem("Component") is ServerBase)
                {
                    FireEndLongOperationEvent(Context);
                    populateData();
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        private void close()
        {
            CommandEventArgs cmd = CreateCommandEventArgs("Close", new Dictionary<string, object>());
            FireModelPropertyChanged(this, cmd);
        }

        /// <summary>
        /// Colour is applied only when "ServerName" is also present, because its check sits inside
        /// that block.
        /// </summary>
        private void updateData(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ServerName"))
            {
                if (data["ServerName"] is string)
                {

                    string serverName = (string)data["ServerName"];
                    if (serverName == "")
                    {
                        CommandEventArgs cmd = CreateCommandEventArgs("InValid", new Dictionary<string, object>());
                        FireModelPropertyChanged(this, cmd);
                    }
                    else
                    {
                        m_ServerBase.Name = ModelBase.paraAllignedName(serverName);
                    }
                }

                //Check if the serve color changed, update it
                if (data.ContainsKey("ServerColor"))
                {
                    if (data["ServerColor"] is System.Drawing.Color)
                    {
                        m_ServerBase.Color.SetFromSystemColor((System.Drawing.Color)data["ServerColor"]);
                    }
                }
            }

            // Heat values are written only for a Server with all three doubles present and a
            // nonzero load and rise; otherwise the stored values stay as they were.
            if (m_ServerType == ServerType.Server)
            {
                Server server = m_ServerBase as Server;
                if ((null != server) && (data["HeatLoad"] is double) && (data["ExpectedTemperatureRise"] is double) && (data["FlowRate"] is double)
                    && ((double)data["HeatLoad"]) != 0 && ((double)data["ExpectedTemperatureRise"]) != 0)
                {
                    string heatRejectstr = (string)data["HeatReject"];
                    double heatReject = heatRejectstr.Length != 0 ? Double.Parse(heatRejectstr) : 0;
                    server.HeatLoad.Value = (double)data["HeatLoad"];
                    server.TemperatureRise.Value = (double)data["ExpectedTemperatureRise"];
                    // The flow rate is stored exactly as the view sent it and is not recomputed
                    // here.
                    server.FlowRate.Value = (double)data["FlowRate"];
                    // As in refreshData, an empty heat-reject string is treated as 0; it is parsed
                    // before any value is written.
                    server.HeatRejectedByLiquid.Value = heatReject;
                }
            }
            // "Close" is fired after the edits even when an empty name raised "InValid" above.
            CommandEventArgs args = CreateCommandEventArgs("Close", new Dictionary<string, object>());
            FireModelPropertyChanged(this, args);
        }

        //This will populate the data on to the server editor
        private void populateData()
        {
            // Load has already checked the type, so this cast does not yield null on that path.
            m_ServerBase = Context.GetDataItem("Component") as ServerBase;
            Dictionary<string, object> data = new Dictionary<string, object>();
            // The name is aligned for display, matching how updateData aligns the name it stores.
            string dispName = ModelBase.paraAllignedName(m_ServerBase.Name);
            data.Add("ServerName", dispName);
            data.Add("ServerHeight", m_ServerBase.Size.Y.Value);
            data.Add("ServerHeightPrafaredUnit", "U");
            data.Add("ServerHeightQuanity", Forms.UserControls.QuantityEnum.Length);
            data.Add("ServerColor", m_ServerBase.Color.GetAsSystemColor());
            // Anything that is not a Server is classed as BlankOrGap, so no heat or flow fields
            // are sent for it.
            m_ServerType = ServerType.BlankOrGap;
            if (m_ServerBase is Server)
            {
                Server server = m_ServerBase as Server;
                data.Add("HeatLoad", server.HeatLoad.Value);
                data.Add("HeatLoadQuantity", Forms.UserControls.QuantityEnum.Power);
                data.Add("ExpectedTemperatureRise", server.TemperatureRise.Value);
                data.Add("ExpectedTemperatureRiseQuantity", Forms.UserControls.QuantityEnum.RelativeTemperature);
                data.Add("FlowRate", server.FlowRate.Value);
                data.Add("HeatReject", server.HeatRejectedByLiquid.Value);
                data.Add("FlowRateQuantity", Forms.UserControls.QuantityEnum.VolumeFlowRate);
                m_ServerType = ServerType.Server;
            }

            // The dialog gets the same classification that refreshData and updateData later check
            // through m_ServerType.
            data.Add("ServerType", m_ServerType);
            CommandEventArgs cmd = CreateCommandEventArgs("LoadAndShowDialog", data);
            FireModelPropertyChanged(this, cmd);
        }
    }

    /// <summary>
    /// A mutable value type holding a server's start row and column, its height and its colour.
    /// </summary>
    public struct ServerProperties
    {
        public int ServerStartRow
        {
            get;
            set;
        }

        public int ServerHeight
        {
            get;
            set;
        }

        public int ServerStartColumn
        {
            get;
            set;
        }

        public System.Drawing.Color Color
        {
            get;
            set;
        }
    }
}
