/*
 * Reads the rack row from the context's "Component" into a slot layout and hands it to the view.
 * The layout has one column per rack, holding its servers, blanks and gaps placed by slot. On
 * Apply, the whole row is first checked with CheckRow. Then, for each changed rack, removed
 * devices are deleted, kept ones are rewritten and added or fill devices are created, converting
 * between slots and lengths with the U height read at Load. Load must run before Apply, because
 * apply depends on the row, layout and U height that Load sets.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The Rack Builder of the rack row in "Component": each rack of the row as a column of U slots
    /// with its servers, blanks and gaps (a <see cref="RackLayout"/> the view edits), written back
    /// to the racks on "Apply" once the row has no problem left.
    /// </summary>
    public class RackBuilderModel : ModelBase
    {
        private RackRow m_row;
        private RackLayout m_layout;
        private double m_uHeight;

        /// <summary>
        /// True once an edit was written back to the row.
        /// </summary>
        public bool Applied { get; private set; }

        public RackBuilderModel(ICommContext context)
            : base(context)
        {
        }

        public override void Load()
        {
            m_row = Context.GetDataItem("Component") as RackRow;
            if (m_row == null)
            {
                throw new Exception("Invalid Input Data");
            }
            // This value is read once per Load, and every slot-to-length conversion in both
            // loading and applying uses it.
            m_uHeight = CoolSimConstants.Instance.UHeight.Value;
            m_layout = new RackLayout();
            // The volumetric heat factor is room density times specific heat: for example, a
            // density of 1.2 and a specific heat of 1005 give 1206.
            m_layout.RhoCp = CoolSimDocument.GetRoom().Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value;
            foreach (Rack rack in m_row.Racks)
            {
                m_layout.Racks.Add(loadRack(rack));
            }
            // Called only after every rack of the row has been added, so whatever it records
            // covers the whole row.
            m_layout.MarkLoaded();

            FireModelPropertyChanged(this, CreateCommandEventArgs("UpdateAndShowDialog", new Dictionary<string, object>()
            {
                { "Layout", m_layout },
                { "RowName", m_row.Name }
            }));
        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Only "Apply" is acted on; other commands fall through. An exception is reported
                // to the "Messages" library instead of propagating to the view.
                switch (args.CommandName)
                {
                    case "Apply":
                        apply();
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        private RackColumn loadRack(Rack rack)
        {
            // Source keeps the rack itself so that apply can write the edited column back to it.
            // The slot count comes from the rack height and the U height.
            RackColumn column = new RackColumn
            {
                Name = rack.Name,
                Slots = RackLayout.SlotsFor(rack.Size.Y.Value, m_uHeight),
                HeatLoad = rack.HeatLoad.Value,
                TempRise = rack.TempRiseExpected.Value,
                LiquidPercent = rack.HeatRejectedByLiquid.Value,
                Airflow = rack.FlowRate.Value,
                Source = rack
            };
            // A Server maps to the Server kind and a ServerBlank to Blank; any other ServerBase
            // becomes a Gap.
            foreach (ServerBase server in rack.Servers.GetCommChildren<ServerBase>(false))
            {
                RackDevice device = new RackDevice
                {
                    Kind = server is Server ? RackDeviceKind.Server : server is ServerBlank ? RackDeviceKind.Blank : RackDeviceKind.Gap,
                    Name = server.Name,
                    Height = RackLayout.SlotsFor(server.Size.Y.Value, m_uHeight),
                    Color = server.Color.GetAsSystemColor().ToArgb(),
                    Source = server
                };
                // Converts the server's vertical translation into a bottom slot index. OffsetY in
                // writeDevice does the reverse conversion.
                device.Bottom = RackLayout.BottomFromOffset(server.Transform.Translation.Y.Value, device.Height, column.Slots, m_uHeight);
                // Only real servers carry thermal values; blanks and gaps leave those fields of
                // the device unset.
                if (server is Server s)
                {
                    device.HeatLoad = s.HeatLoad.Value;
                    device.TempRise = s.TemperatureRise.Value;
                    device.LiquidPercent = s.HeatRejectedByLiquid.Value;
                    device.Airflow = s.FlowRate.Value;
                }
                column.Devices.Add(device);
            }
            return column;
        }

        /// <summary>
        /// Refuses a row with a problem (with its message); else writes each changed rack back and
        /// closes the dialog.
        /// </summary>
        private void apply()
        {
            // An empty string means the row is acceptable. Any message refuses the apply, writes
            // nothing and fires no Close, so the dialog stays open.
            string problem = m_layout.CheckRow();
            if (problem.Length != 0)
            {
                FireModelPropertyChanged(this, CreateCommandEventArgs("Refused", new Dictionary<string, object>() { { "Message", problem } }));
                return;
            }

            foreach (RackChange change in m_layout.Changes())
            {
                Rack rack = change.Rack.Source;
                // Each removed server is first unlinked from both the rack's collection and its
                // geometry children, and only then detached and closed out.
                foreach (ServerBase removed in change.Removed)
                {
                    rack.Servers.Remove(removed);
                    rack.RemoveChildGeometry(removed.GUID);
                    removed.DetachObject(true, Context);
                    removed.CloseOut(Context);
                }
                foreach (RackDevice device in change.Kept)
                {
                    writeDevice(rack, change.Rack, device, device.Source);
                }
                foreach (RackDevice device in change.Added.Concat(change.Fills))
                {
                    // The cast to ServerBase lets the nested conditional resolve to one type. A
                    // kind other than Server or Blank yields a ServerGap.
                    ServerBase server = device.Kind == RackDeviceKind.Server ? new Server() : device.Kind == RackDeviceKind.Blank ? (ServerBase)new ServerBlank() : new ServerGap();
                    if (device.Kind == RackDeviceKind.Server && device.CopyOf is Server original)
                    {
                        ((Server)server).Make.Value = original.Make.Value;
                        ((Server)server).Model.Value = original.Model.Value;
                    }
                    setDirection(rack, server);
                    // A server keeps its own colour unless that colour is 0. Blanks and gaps
                    // always take the palette colour for their kind.
                    if (device.Kind != RackDeviceKind.Server || device.Color == 0)
                    {
                        device.Color = CoolSimColors.Instance[device.Kind == RackDeviceKind.Server ? "Rack Server" : device.Kind == RackDeviceKind.Blank ? "Rack Blank" : "Rack Gap"].GetAsSystemColor().ToArgb();
                    }
                    // Generated names are given only to blanks and gaps whose name is empty;
                    // servers keep device.Name as it is.
                    if (device.Kind != RackDeviceKind.Server && string.IsNullOrEmpty(device.Name))
                    {
                        device.Name = rack.Servers.GetNextAvailableName(device.Kind.ToString());
                    }
                    writeDevice(rack, change.Rack, device, server);
                    rack.Servers.Add(server);
                    rack.AddChildGeometry(server.GUID);
                    server.GeometryParent = rack.GUID;
                    // Pointing the device at the new server ties the layout entry to the live
                    // object that was just created.
                    device.Source = server;
                }

                // The rack fields below are copied from the column after KeepTotals has run on it.
                RackLayout.KeepTotals(change.Rack);
                rack.Name = change.Rack.Name;
                rack.HeatLoad.Value = change.Rack.HeatLoad;
                rack.TempRiseExpected.Value = change.Rack.TempRise;
                rack.HeatRejectedByLiquid.Value = change.Rack.LiquidPercent;
                rack.FlowRate.Value = change.Rack.Airflow;
                // The rack switches to its own total heat load only when its column holds no
                // servers.
                rack.UseTotalHeatLoad.Value = !change.Rack.HasServers;
                rack.Invalidate();
                rack.RefreshObject(Context);
                // Set inside the loop, so Applied becomes true only if Changes yielded at least
                // one rack.
                Applied = true;
            }
            if (Applied)
            {
                m_row.IndividualRackSpecification.Value = true;
                m_row.RefreshObject(Context);
            }
            // Close is also sent when no rack changed, as long as CheckRow passed.
            FireModelPropertyChanged(this, CreateCommandEventArgs("Close", new Dictionary<string, object>()));
        }

        private static void setDirection(Rack rack, ServerBase server)
        {
            // A Server's airflow direction is FlowDirection, while blanks and gaps use
            // FrontDirection. The final cast expects only these three kinds.
            NormalVectorComm direction = server is Server s ? s.FlowDirection : server is ServerBlank b ? b.FrontDirection : ((ServerGap)server).FrontDirection;
            direction.X.Value = rack.FlowDirection.X.Value;
            direction.Y.Value = rack.FlowDirection.Y.Value;
            direction.Z.Value = rack.FlowDirection.Z.Value;
        }

        /// <summary>
        /// Places the server in slots device.Bottom to device.Top of the rack, with its name,
        /// colour and (a server) thermal values.
        /// </summary>
        private void writeDevice(Rack rack, RackColumn column, RackDevice device, ServerBase server)
        {
            server.Name = device.Name;
            // Width and depth follow the rack. Height is slots times U height, so with a U height
            // of 0.05, a device 2 slots high becomes 0.1 tall.
            server.Size.X.Value = rack.Size.X.Value;
            server.Size.Z.Value = rack.Size.Z.Value;
            server.Size.Y.Value = device.Height * m_uHeight;
            server.Transform.Translation.Y.Value = RackLayout.OffsetY(device.Bottom, device.Height, column.Slots, m_uHeight);
            server.Color.SetFromSystemColor(System.Drawing.Color.FromArgb(device.Color));
            if (server is Server s)
            {
                s.HeatLoad.Value = device.HeatLoad;
                s.TemperatureRise.Value = device.TempRise;
                s.HeatRejectedByLiquid.Value = device.LiquidPercent;
                s.FlowRate.Value = device.Airflow;
            }
            server.Invalidate();
        }
    }
}
