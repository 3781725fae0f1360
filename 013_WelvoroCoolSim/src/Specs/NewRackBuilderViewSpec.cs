/*
 * Builds a modal edit dialog for one server. Serverinfo hands it the ServerBase, and buildSpec,
 * called by the base class, turns that server's name and size in rack units into atoms in the
 * session's current package. For plain servers it also adds atoms for heat load, temperature rise
 * and flow rate. Each atom gets a view bound to it through a data path. Serverinfo must run before
 * the spec is built, because buildSpec reads m_server without a check. buildSpec raises the start
 * of a long operation and StopWaiting raises its end, so the two are called as a pair; the Fire
 * methods send named session commands carrying the session name.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using System.Linq;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Singletons;


namespace Welvoro.CoolSim.Specs
{
    public class NewRackBuilderViewSpec : StandardFormViewSpec
    {
        public RackRow rw;
        ServerBase m_server;

        /// <summary>
        /// Holds the package the last buildSpec put its atoms into, taken from the session's
        /// current context.
        /// </summary>
        IPackageComm m_package;

        /// <summary>
        /// Atoms that buildSpec creates afresh on each call and adds to the package, where the
        /// views find them by name.
        /// </summary>
        StringComm serverName;
        StringComm serverSize;
        DoubleComm heatLoadRB;
        DoubleComm expctdTempRiseRB;
        DoubleComm flowRateRB;

        /// <summary>
        /// Sets up a hidden, modal, top-most form with only a Close button; its content comes later
        /// from buildSpec.
        /// </summary>
        public NewRackBuilderViewSpec()
        {
            this.FormButtonType = StandardFormButtonType.CloseOnly;
            this.IsModal = true;
            this.IsTopMost = true;
            this.Visible = false;
            this.Name = "ServerEdit";
            this.Label = "Edit Server";

            this.FormSizeType = StandardFormSizeType.Medium;
            this.FormType = StandardFormType.NoIcon;
        }

        #region CommCommands

        /// <summary>
        /// Swallows value-change and check events raised by a text-box-and-button view whose
        /// DataPath equals this spec's GUID, and every dialog-button press; all other commands go
        /// on to the base class.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if ((args.CommandName == "ValueChanged") && (sender is TextBoxAndButtonViewSpec) && (((TextBoxAndButtonViewSpec)sender).DataPath == this.GUID))
            {
                // Do nothing.
            }
            else if (args.CommandName == "DialogButtonPressed")
            {
                // Do nothing.
            }
            else if ((args.CommandName == "Checked") && (sender is TextBoxAndButtonViewSpec) && (((TextBoxAndButtonViewSpec)sender).DataPath == this.GUID))
            {
                // Do nothing.
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }

        #endregion
        #region Overridden Methods

        /// <summary>
        /// Called by the base class when the spec should be built. This is the main purpose of deriving from this class.
        /// </summary>
        /// <param name="context"></param>
        protected override void buildSpec(ICommContext context)
        {
            // Starts a long operation that stays open until StopWaiting is called; nothing in
            // buildSpec ends it.
            fireStartLongOperationEvent(context);
            // Keeps the current package both locally and in m_package; every atom below is added
            // to it and every view's path points into it.
            IPackageComm package = m_package = context.CurrentApplication.Session.CurrentContext.CurrentPackage;

            // Now add the views
            this.Clear<IViewSpec>();

            VerticalLayoutViewSpec outerlayout = new VerticalLayoutViewSpec();
            outerlayout.Name = "RackBuilder Vertical Layout";
            Add(outerlayout);


            LineGroupViewSpec serverEditGroup = new LineGroupViewSpec();
            serverEditGroup.Name = "ServeEditDialog";
            serverEditGroup.ShowBorder = true;
            serverEditGroup.Label = "Server Edit Box";
            serverEditGroup.Height = 120;
            outerlayout.Add(serverEditGroup);

            serverName = new StringComm();
            // The name atom is named after the server itself, so its package entry and the last
            // segment of its path both equal the server's name.
            serverName.Name = m_server.Name;
            serverName.Value = m_server.Name;

            serverSize = new StringComm();
            serverSize.Name = "Size" + m_server.Name;
            // Expresses the server's height in rack units: a Y size of 0.0889 with a UHeight of
            // 0.04445 gives the text "2".
            serverSize.Value = (m_server.Size.Y.Value / CoolSimConstants.Instance.UHeight.Value).ToString();

            // Any type other than "Server" gets only the name and size fields; a plain server also
            // gets its three thermal values.
            if (m_server.Type != "Server")
            {
                package.Add(serverName);
                package.Add(serverSize);

                StringViewSpec serNameVS = new StringViewSpec();
                serNameVS.Name = "Server Name";
                serNameVS.Label = "Server Name";
                serNameVS.Enabled = true;
                // Bound as DataPath + package name + "/" + atom name, so for package "P" and
                // server "S1" the path ends in "P/S1".
                serNameVS.DataPath = DataPath + package.Name + "/" + serverName.Name;
                serverEditGroup.Add(serNameVS);

                StringViewSpec serSizeVS = new StringViewSpec();
                serSizeVS.Name = "Server Size";
                serSizeVS.Label = "Server Size";
                serSizeVS.DataPath = DataPath + package.Name + "/" + serverSize.Name;
                serverEditGroup.Add(serSizeVS);
            }
            else
            {
                heatLoadRB = new DoubleComm();
                // Suffixing the server name keeps the atoms of different servers apart within one
                // package.
                heatLoadRB.Name = "heatLoadRB"+serverName.Name;
                heatLoadRB.Quantity = "Power";
                // The three values are copied from the server taken as a Server instance: its
                // current heat load, temperature rise and flow rate.
                heatLoadRB.Value = (m_server as Server).HeatLoad.Value;

                expctdTempRiseRB = new DoubleComm();
                expctdTempRiseRB.Name = "expctdTempRiseRB"+serverName.Name;
                expctdTempRiseRB.Quantity = "RelativeTemperature";
                expctdTempRiseRB.Value = (m_server as Server).TemperatureRise.Value;

                flowRateRB = new DoubleComm();
                flowRateRB.Name = "flowRateRB"+serverName.Name;
                flowRateRB.Quantity = "VolumeFlowRate";
                flowRateRB.Value = (m_server as Server).FlowRate.Value;

                // When the package reports the name atom as present, the name atom and the three
                // numeric atoms are removed before the new ones are added.
                if (package.Contains(serverName))
                {
                    package.Remove(serverName);
                    package.Remove(heatLoadRB);
                    package.Remove(expctdTempRiseRB);
                    package.Remove(flowRateRB);
                }
                package.Add(serverName);
                package.Add(serverSize);
                package.Add(heatLoadRB);
                package.Add(expctdTempRiseRB);
                package.Add(flowRateRB);


                StringViewSpec serNameVS = new StringViewSpec();
                serNameVS.Name = "Server Name";
                serNameVS.Label = "Server Name";
                serNameVS.DataPath = DataPath + package.Name + "/" + serverName.Name;
                serverEditGroup.Add(serNameVS);

                StringViewSpec serSizeVS = new StringViewSpec();
                serSizeVS.Name = "Server Size";
                serSizeVS.Label = "Server Size";
                serSizeVS.DataPath = DataPath + package.Name + "/" + serverSize.Name;
                serSizeVS.Enabled = false; //To avoid cyclical data dependancies.
                serverEditGroup.Add(serSizeVS);

                FloatViewSpec heatLoadVS = new FloatViewSpec();
                heatLoadVS.Name = "Server Heat Load";
                heatLoadVS.Label = "Server Heat Load";
                // AcceptableUnits is the comma-joined list of every unit the application offers
                // for the atom's quantity, here Power.
                heatLoadVS.AcceptableUnits = StringUtilities.JoinByComma(context.CurrentMainApplication.GetAllAvailableUnitsForQuanitity(heatLoadRB.Quantity, context));
                // This path is spelled out rather than built from heatLoadRB.Name, so it has to
                // stay in step with the name given above; the two paths below follow the same
                // pattern.
                heatLoadVS.DataPath = DataPath + package.Name + "/heatLoadRB"+serverName.Name;
                heatLoadVS.Alignment = AlignmentTypes.LeftTop;
                serverEditGroup.Add(heatLoadVS);

                FloatViewSpec tempRiseVS = new FloatViewSpec();
                tempRiseVS.Name = "ExpctdTempRise";
                tempRiseVS.Label = "Expctd Temp Rise";
                tempRiseVS.AcceptableUnits = StringUtilities.JoinByComma(context.CurrentMainApplication.GetAllAvailableUnitsForQuanitity(expctdTempRiseRB.Quantity, context));
                tempRiseVS.DataPath = DataPath + package.Name + "/expctdTempRiseRB"+serverName.Name;
                tempRiseVS.Alignment = AlignmentTypes.LeftTop;
                serverEditGroup.Add(tempRiseVS);

                FloatViewSpec flowRateVS = new FloatViewSpec();
                flowRateVS.Name = "Flow Rate";
                flowRateVS.Label = "Flow Rate";
                flowRateVS.AcceptableUnits = StringUtilities.JoinByComma(context.CurrentMainApplication.GetAllAvailableUnitsForQuanitity(flowRateRB.Quantity, context));
                flowRateVS.DataPath = DataPath + package.Name + "/flowRateRB"+serverName.Name;
                flowRateVS.Alignment = AlignmentTypes.LeftTop;
                serverEditGroup.Add(flowRateVS);

            }
        }

        /// <summary>
        /// Ends the long operation that buildSpec started.
        /// </summary>
        public void StopWaiting(ICommContext context)
        {
            fireEndLongOperationEvent(context);
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);

            // Don't need to do anything because of the databindings.
        }

        /// <summary>
        /// Always reports success, whatever the base activation returns.
        /// </summary>
        protected override bool activate(ICommContext context)
        {
            base.activate(context);
            return true;
        }

        /// <summary>
        /// Each Fire method puts the session name under the key "Session" and raises a command
        /// named after the method; fireEvent is passed straight to FireEvent.
        /// </summary>
        public virtual void FireRefreshSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("RefreshSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }
        public virtual void FireRetrieveSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("RetrieveSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }
        public virtual void FireRemoveSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("RemoveSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }
        public virtual void FireKillSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("KillSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        #endregion

        /// <summary>
        /// Only stores the reference; nothing is rebuilt until the base class next calls buildSpec.
        /// </summary>
        public void Serverinfo(ServerBase sb)
        {
            m_server = sb;
        }

    }
}
