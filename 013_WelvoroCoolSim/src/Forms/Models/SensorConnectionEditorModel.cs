/*
 * Drives the sensor connection dialog. It links sensors to CRACs, keeps the room's reference
 * sensors and trigger criteria, and copies and pastes sensor connections and VFD settings between
 * CRACs. Load collects the CRACs, marks sensors that are already attached or are references, fades
 * the surrounding geometry, highlights the first selection and sends UpdateAndShowDialog. After
 * that the view sends commands to HandleCommandEvent, which changes the CRAC, sensor and room
 * objects directly, then re-highlights and sends Refresh with a fresh state(). Close undoes the
 * highlighting and fading, using the original alpha values kept in m_ghosted since Load.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;


namespace Welvoro.CoolSim.Forms.Models
{
    public class SensorConnectionEditorModel : ModelBase
    {
        private const string Caption = "Sensor Connections";

        /// <summary>
        /// Every object faded by ghost(true), mapped to the PowerViewFade holding the alpha values
        /// it had before. ghost(false) uses these to put the objects back and then empties the map.
        /// </summary>
        private readonly Dictionary<IGeometryComm, PowerViewFade> m_ghosted = new Dictionary<IGeometryComm, PowerViewFade>();

        private readonly CoolSimDoc doc;
        private Room room;
        /// <summary>
        /// When true, the highlight shows the room's reference sensors (RSSensor) and no CRAC. When
        /// false, it shows the selected CRACs and the sensors attached to any of them.
        /// </summary>
        private bool m_reference;
        /// <summary>
        /// The CRACs whose connections are highlighted. Load seeds it with one CRAC and
        /// HighLightCracs replaces it.
        /// </summary>
        private List<Crac> m_selected = new List<Crac>();

        /// <summary>
        /// GUIDs of the CRACs last copied from. Being static, they are shared by every instance of
        /// this model, so a copy made in one opening of the dialog can be pasted in a later one.
        /// copied() resolves them back to a CRAC on each use.
        /// </summary>
        private static string s_copiedSensors;
        private static string s_copiedVFD;

        public SensorConnectionEditorModel(ICommContext context) : base(context)
        {
            this.doc = (CoolSimDoc)context.CurrentRootDocument;
        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "HighLightCracs":
                    select(args.Data);
                    break;
                case "ShowReference":
                    // Reference mode is on only when the data holds an "On" entry that is the
                    // boolean true. A missing entry or any other value turns it off.
                    this.m_reference = args.Data.TryGetValue("On", out object m_result) && m_result is bool && (bool)m_result;
                    break;
                case "ConnectObjects":
                    connectObjects(args.Data);
                    break;
                case "DisconnectObjects":
                    disconnectObjects(args.Data);
                    break;
                case "OpenVFDData":
                    openVFDData(args.Data);
                    break;
                case "CopySensorConnections":
                    copySensorConnections(args.Data);
                    break;
                case "CopyVFDData":
                    copyVFDData(args.Data);
                    break;
                case "PasteSensorConnections":
                    pasteSensorConnections(args.Data);
                    break;
                case "PasteVFDData":
                    pasteVFDData(args.Data);
                    break;
                case "RemoveConnections":
                    removeConnections(args.Data);
                    break;
                case "RSUpdateTriggerCriteria":
                    RSupdateTriggerCriteria(args.Data);
                    break;
                case "RSConnectObjects":
                    RSconnectObjects(args.Data);
                    break;
                case "RSDisconnectObjects":
                    RSdisconnectObjects(args.Data);
                    break;
                // Close and unknown commands return before the refresh below, so closing sends no
                // Refresh and leaves the highlights as close() set them.
                case "Close":
                    close();
                    return;
                default:
                    return;
            }
            // Every handled command except Close ends here, so the highlight and the dialog's
            // state follow each change without each handler doing it itself.
            this.refresh();
        }

        public override void Load()
        {
            Dictionary<string, object> data;
            using (new CursorWait(false, false))
            {
                List<GeometryComm> list = this.populateCracList();
                // With no CRAC, the method returns before anything is faded or highlighted, and no
                // UpdateAndShowDialog is sent.
                if (list.Count == 0)
                {
                    DaylightMessageBox.Show("Add a CRAC first.\nSensor connections link sensors to CRACs, and this model has none.", Caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    return;
                }
                // The room must be set before markSensors and state(), which both read it.
                this.room = this.doc.GetRoom();
                // Runs before showHighlights because reference mode lights sensors by the RSSensor
                // flag set here.
                this.markSensors();
                // The first selection is the CRAC stored in the context as SelectedCRAC when it is
                // one of the container's CRACs; otherwise it is the first CRAC in the container.
                this.m_selected = new List<Crac>
                {
                    this.Context.GetDataItem("SelectedCRAC") is Crac current && list.Contains(current) ? current : (Crac)list[0]
                };
                this.ghost(true);
                this.showHighlights();
                data = this.state();
                data.Add("CRACList", list);
                data.Add("AllSensors", this.populateSensorList());
                data.Add("ConnectedCrac", m_selected.First());
            }
            // Fired after the wait cursor's using block has ended, with the data that was built
            // inside it.
            this.FireModelPropertyChanged(this, CreateCommandEventArgs("UpdateAndShowDialog", data));
        }

        /// <summary>What both the dialog's items and the refresh are built from.</summary>
        private Dictionary<string, object> state()
        {
            // CopiedSensorsFrom and CopiedVFDFrom carry the resolved source CRAC, or null when
            // copied() finds none.
            return new Dictionary<string, object>
            {
                { "RSTriggereCriteria", this.room.RSTriggerCriteria_string },
                { "CopiedSensorsFrom", copied(s_copiedSensors, false) },
                { "CopiedVFDFrom", copied(s_copiedVFD, true) },
            };
        }

        private void refresh()
        {
            using (new CursorWait(false, false))
            {
                this.showHighlights();
            }
            this.FireModelPropertyChanged(this, CreateCommandEventArgs("Refresh", this.state()));
        }

        private void select(Dictionary<string, object> data)
        {
            // Only a List<IGeometryComm> replaces the selection. Non-CRAC items are dropped, and
            // an empty list clears the selection so nothing is highlighted.
            if (data.TryGetValue("SelectedCracList", out object list) && list is List<IGeometryComm> all)
            {
                this.m_selected = all.OfType<Crac>().ToList();
            }
        }

        /// <summary>
        /// Notices which sensors are already attached to a CRAC or are the reference sensors, so the dialog
        /// does not offer them a second time and so highlighting a sensor can tell the difference between it
        /// being selected and it merely being the unselected CRACs' reference.
        /// </summary>
        private void markSensors()
        {
            // First pass: any sensor whose GUID is in some CRAC's AttachedSensorsGUID is flagged
            // unavailable. Both passes only set flags and never clear them, so a sensor in neither
            // list keeps the flags it already had.
            SensorContainer sensors = this.sensors();
            foreach (GeometryComm geometryComm in this.populateCracList())
            {
                foreach (Sensor sensor in sensors)
                {
                    if (((Crac)geometryComm).AttachedSensorsGUID.Contains(sensor.GUID))
                    {
                        sensor.RSSensor_available = false;
                    }
                }
            }
            // Second pass: sensors whose GUIDs are in the room's AttachedObjectsList are the
            // reference sensors and get RSSensor set.
            var attachedGuids = this.room.AttachedObjectsList;
            foreach (Sensor sensor in sensors)
            {
                if (attachedGuids.Contains(sensor.GUID))
                {
                    sensor.RSSensor = true;
                }
            }
        }

        private SensorContainer sensors()
        {
            var list = CoolSimDocument.GetCommChildrenByType("SensorContainer", true);
            // Throws when the lookup returns null; otherwise the first SensorContainer found is
            // used.
            return (SensorContainer)(list is null ? throw new Exception("No Sensor Container Found") : list)[0];
        }

        private List<GeometryComm> populateSensorList()
        {
            var list = new List<GeometryComm>();
            foreach (Sensor sensor in this.sensors())
            {
                list.Add(sensor);
            }
            return list;
        }

        private List<GeometryComm> populateCracList()
        {
            var commChildrenByType = CoolSimDocument.GetCommChildrenByType("CracContainer", true);
            // Same pattern as sensors(): throws on a null lookup, otherwise takes the first
            // CracContainer.
            var container = commChildrenByType is null ? throw new Exception("No CRAC Container Found") : commChildrenByType[0];
            var list = new List<GeometryComm>();
            foreach (Crac crac in (CracContainer)container)
            {
                list.Add(crac);
            }
            return list;
        }

        private void showHighlights()
        {
            foreach (Crac crac in this.populateCracList())
            {
                // In reference mode no CRAC is lit; otherwise exactly the selected CRACs are lit.
                this.setHighlight(crac, !this.m_reference && this.m_selected.Contains(crac));
            }
            foreach (Sensor sensor in this.sensors())
            {
                // Example: with CRACs A and B selected and a sensor attached only to B, the sensor
                // is lit outside reference mode. In reference mode it is lit only if its RSSensor
                // flag is set.
                bool lit = this.m_reference
                    ? sensor.RSSensor
                    : this.m_selected.Any(c => c.AttachedSensorsGUID.Contains(sensor.GUID));
                this.setHighlight(sensor, lit);
            }
        }

        private void setHighlight(IGeometryComm comm, bool lit)
        {
            // Sensors and CRACs are refreshed only when their flag actually changes, so repeated
            // refreshes redraw nothing that is already right. Any other object is refreshed every
            // time.
            if (comm is Sensor sensor)
            {
                if (sensor.HighlightSensor == lit)
                {
                    return;
                }
                sensor.HighlightSensor = lit;
            }
            else if (comm is Crac crac)
            {
                if (crac.HighlightCrac == lit)
                {
                    return;
                }
                crac.HighlightCrac = lit;
            }
            comm.RefreshObject(this.Context);
        }

        private void ghost(bool on)
        {
            if (!on)
            {
                foreach (var entry in this.m_ghosted)
                {
                    IGeometryComm comm = entry.Key;
                    // The current alpha values are passed into RestoredColor and RestoredLine, and
                    // what they return is written back.
                    comm.Color.A.Value = entry.Value.RestoredColor(comm.Color.A.Value);
                    comm.LineColor.A.Value = entry.Value.RestoredLine(comm.LineColor.A.Value);
                    comm.RefreshObject(this.Context);
                }
                // Clearing the map lets a later ghost(true) record fresh original values.
                this.m_ghosted.Clear();
                return;
            }

            var geometry = new List<IGeometryComm>();
            foreach (IGeometryComm commChildren in this.GeometryDocument.GetGeometricRoot(this.Context).GetAllGeometryChildren(this.Context))
            {
                // Rack rows, CRACs and sensors are skipped so they stay at full strength. NewDuct
                // objects are skipped further down.
                if (commChildren.Type == "RackRow" || commChildren.Type == "Crac" || commChildren.Type == "Sensor")
                {
                    continue;
                }
                // A tile row is not faded itself. It is replaced by all its own geometry children,
                // which are added without the type checks above.
                if (commChildren is TileRow tileRow)
                {
                    geometry.AddRange(tileRow.GetAllGeometryChildren(this.Context));
                    continue;
                }
                if (commChildren is NewDuct)
                {
                    continue;
                }
                geometry.Add(commChildren);
            }
            foreach (IGeometryComm comm in geometry)
            {
                // Objects already recorded are skipped, so calling ghost(true) twice cannot store
                // an already faded alpha as the original.
                if (this.m_ghosted.ContainsKey(comm))
                {
                    continue;
                }
                var fade = PowerViewFade.Of(comm.Color.A.Value, comm.LineColor.A.Value);
                // Recorded even when the fade changes nothing, so ghost(false) restores and
                // refreshes it like the others.
                this.m_ghosted.Add(comm, fade);
                // Only an object whose alpha actually changes is written and redrawn here.
                if (fade.FadedColor != fade.Color || fade.FadedLine != fade.Line)
                {
                    comm.Color.A.Value = fade.FadedColor;
                    comm.LineColor.A.Value = fade.FadedLine;
                    comm.RefreshObject(this.Context);
                }
            }
        }

        private void RSdisconnectObjects(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("SelectedItemsList"))
            {
                return;
            }
            // The items are cast to Sensor below, so the list is expected to hold only sensors.
            List<GeometryComm> list = data["SelectedItemsList"] as List<GeometryComm>;
            for (int j = 0; j < list.Count; j++)
            {
                // Removes each GUID from the room's reference list, then clears the RSSensor flag
                // that reference mode highlights by.
                this.room.AttachedObjectsList.Remove(list[j].GUID);
            }
            foreach (GeometryComm geometryComm in list)
            {
                ((Sensor)geometryComm).RSSensor = false;
            }
        }

        private void RSconnectObjects(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("SelectedItemsList"))
            {
                return;
            }
            List<GeometryComm> list = data["SelectedItemsList"] as List<GeometryComm>;
            for (int j = 0; j < list.Count; j++)
            {
                // Each reference entry is a StringComm whose value and Name are both the sensor
                // GUID.
                var stringComm = new StringComm(list[j].GUID)
                {
                    Name = list[j].GUID
                };
                this.room.AttachedObjectsList.Add(stringComm);
            }
            foreach (GeometryComm geometryComm in list)
            {
                ((Sensor)geometryComm).RSSensor = true;
            }
        }

        private void RSupdateTriggerCriteria(Dictionary<string, object> data)
        {
            // The stored criteria change only when a string is supplied. state() sends the value
            // back as RSTriggereCriteria on the next refresh.
            if (data.ContainsKey("RSTriggerCriteria") && data["RSTriggerCriteria"] is string criteria)
            {
                this.room.RSTriggerCriteria_string = criteria;
            }
        }

        private void connectObjects(Dictionary<string, object> data)
        {
            using (new CursorWait(false, false))
            {
                // Both the sensors and the target CRAC must be supplied, and SelectedCrac must be
                // a Crac, or nothing changes.
                if (!data.ContainsKey("SelectedItemsList") || !data.ContainsKey("SelectedCrac"))
                {
                    return;
                }
                var list = data["SelectedItemsList"] as List<GeometryComm>;
                var sensorOfType = data["SensorOfType"] as string;
                if (!(data["SelectedCrac"] is Crac crac))
                {
                    return;
                }
                // The sensors are flagged unavailable before the type checks below, so this
                // happens even when no GUID ends up being added.
                foreach (GeometryComm geometryComm in list)
                {
                    ((Sensor)geometryComm).RSSensor_available = false;
                }
                // A CRAC with no sensors takes its type from SensorOfType. "Pressure" or
                // "Temperature" adds the GUIDs and switches the CRAC through follow; any other
                // value adds nothing.
                if (crac.AttachedSensorsGUID.Count == 0)
                {
                    if (sensorOfType == "Pressure")
                    {
                        for (int j = 0; j < list.Count; j++)
                        {
                            var stringComm = new StringComm(list[j].GUID)
                            {
                                Name = list[j].GUID
                            };
                            crac.AttachedSensorsGUID.Add(stringComm);
                        }
                        follow(crac, SensorType.PressureType);
                    }
                    else if (sensorOfType == "Temperature")
                    {
                        for (int j = 0; j < list.Count; j++)
                        {
                            var stringComm = new StringComm(list[j].GUID)
                            {
                                Name = list[j].GUID
                            };
                            crac.AttachedSensorsGUID.Add(stringComm);
                        }
                        follow(crac, SensorType.TemperatureType);
                    }
                }
                else
                {
                    // A CRAC that already has sensors keeps its SensorsType. The new GUIDs are
                    // appended whenever that type is pressure or temperature, whatever
                    // SensorOfType holds.
                    SensorType sensorType = crac.SensorsType;
                    if (sensorType == SensorType.PressureType || sensorType == SensorType.TemperatureType)
                    {
                        for (int j = 0; j < list.Count; j++)
                        {
                            var stringComm = new StringComm(list[j].GUID)
                            {
                                Name = list[j].GUID
                            };
                            crac.AttachedSensorsGUID.Add(stringComm);
                        }
                    }
                    else
                    {
                        DaylightMessageBox.Show("This CRAC already follows a different sensor type.\nA CRAC can be connected to only one sensor type.", Caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        return;
                    }
                }
                StringListComm stringListComm = crac.AttachedSensorsGUID;
                crac.AttachedSensorsGUID = stringListComm;
            }
        }

        /// <summary>
        /// Makes a CRAC follow a sensor type. The VFD set point is reset to the default for the new
        /// type unless VfdRules.KeepsSetPoint allows the old one, given whether the CRAC was on
        /// pressure before and will be after.
        /// </summary>
        private static void follow(Crac crac, SensorType type)
        {
            bool pressure = type == SensorType.PressureType;
            if (!VfdRules.KeepsSetPoint(crac.SensorsType == SensorType.PressureType, pressure))
            {
                // Pressure set points are stored in Pa and temperature set points in K.
                DoubleComm vfd = crac.VariableFrequencyDriveDataItem.PreTempUnit;
                vfd.Value = VfdRules.DefaultSetPoint(pressure);
                vfd.Quantity = pressure ? "Pressure" : "Temperature";
                vfd.PreferredUnits = pressure ? "Pa" : "K";
            }
            // Set last, because the check above reads the CRAC's previous SensorsType.
            crac.SensorsType = type;
        }

        private void disconnectObjects(Dictionary<string, object> data)
        {
            using (new CursorWait(false, false))
            {
                // Nothing changes unless the sensor list is present and SelectedCrac is a Crac.
                if (!data.ContainsKey("SelectedItemsList") || !data.TryGetValue("SelectedCrac", out object v) || !(v is Crac crac))
                {
                    return;
                }
                var list = data["SelectedItemsList"] as List<GeometryComm>;
                StringListComm stringListComm = crac.AttachedSensorsGUID;
                for (int j = 0; j < list.Count; j++)
                {
                    stringListComm.Remove(list[j].GUID);
                }
                // Collects the Name of every remaining entry on every CRAC. For entries made by
                // this model, the Name is the sensor GUID.
                var attachedGuids = new List<string>();
                foreach (GeometryComm geometryComm in this.populateCracList())
                {
                    foreach (StringComm stringComm in ((Crac)geometryComm).AttachedSensorsGUID)
                    {
                        attachedGuids.Add(stringComm.Name);
                    }
                }
                foreach (Sensor sensor in list)
                {
                    bool stillAttached = false;
                    // A sensor stays unavailable if any remaining entry resolves to an object with
                    // the same Name as the sensor; the match is by object name, not by GUID.
                    foreach (string guid in attachedGuids)
                    {
                        IGeometryComm attached = this.Context.CurrentDocument.FindObject<IGeometryComm>(guid, this.Context);
                        if (attached != null && attached.Name == sensor.Name)
                        {
                            stillAttached = true;
                        }
                    }
                    // Only sensors with no remaining attachment on any CRAC become available
                    // again.
                    if (!stillAttached)
                    {
                        sensor.RSSensor_available = true;
                    }
                }
                crac.AttachedSensorsGUID = stringListComm;
            }
        }

        private static Crac single(Dictionary<string, object> data)
        {
            // Yields a CRAC only when exactly one item is selected and it is a Crac. No items,
            // several items or a non-CRAC item give null.
            return data.TryGetValue("SelectedCracList", out object list) && list is List<IGeometryComm> all && all.Count == 1 ? all[0] as Crac : null;
        }

        private static List<Crac> picked(Dictionary<string, object> data)
        {
            // Unlike single, this accepts any number of items and keeps just the CRACs. Without a
            // list it returns an empty one, so callers loop over nothing.
            return data.TryGetValue("SelectedCracList", out object list) && list is List<IGeometryComm> all
                ? all.OfType<Crac>().ToList()
                : new List<Crac>();
        }

        private void openVFDData(Dictionary<string, object> data)
        {
            Crac crac = single(data);
            if (crac is null)
            {
                return;
            }
            // A CRAC already on VFD opens the editor directly. If it has lost all its sensors, it
            // is instead put back to airflow method 0, which the message calls Constant.
            if (crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator)
            {
                if (crac.AttachedSensorsGUID.Count == 0)
                {
                    DaylightMessageBox.Show("No sensors are connected to this CRAC.\nIts airflow specification has been changed to Constant.", Caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    crac.AirFlowSpecificationMethod.Value = 0;
                    return;
                }
                // The editor finds its CRAC through the context's SelectedCRAC item, which is also
                // where Load reads its first selection.
                this.Context.AddDataItem("SelectedCRAC", crac);
                crac.CoolingMethod.Value = (int)CracCoolingMethod.SupplyTemperature;
                new VFDEditor(this.Context).Load();
                return;
            }
            // Turning VFD on requires at least one connected sensor.
            if (crac.AttachedSensorsGUID.Count == 0)
            {
                DaylightMessageBox.Show("The VFD can't be turned on yet.\nConnect at least one sensor to this CRAC first.", Caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                return;
            }
            this.Context.AddDataItem("SelectedCRAC", crac);
            var editor = new VFDEditor(this.Context) { Model = { TurningOn = true } };
            editor.Load();
            // The result is read straight after Load returns. Only OK switches the airflow to VFD
            // and the cooling method to supply temperature; cancelling leaves both as they were.
            if (editor.View.DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                crac.AirFlowSpecificationMethod.Value = (int)AirFlowSpecification.VFDDataGenerator;
                crac.CoolingMethod.Value = (int)CracCoolingMethod.SupplyTemperature;
            }
        }

        /// <summary>The CRAC a Copy click remembered, provided it still exists and still has whatever is being copied - a CRAC whose connections were since removed offers nothing to copy.</summary>
        private Crac copied(string guid, bool needsVFD)
        {
            if (string.IsNullOrEmpty(guid))
            {
                return null;
            }
            if (!(this.Context.CurrentDocument.FindObject<IGeometryComm>(guid, this.Context) is Crac crac))
            {
                return null;
            }
            // Because state() calls this on each refresh, a source that loses its sensors or
            // leaves VFD mode stops being offered at the next refresh, although its GUID stays
            // stored.
            return needsVFD
                ? crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator ? crac : null
                : crac.AttachedSensorsGUID.Count == 0 ? null : crac;
        }

        private void copySensorConnections(Dictionary<string, object> data)
        {
            // Copying needs exactly one CRAC with sensors. Otherwise the earlier copy source, if
            // any, is kept.
            if (single(data) is Crac crac && crac.AttachedSensorsGUID.Count != 0)
            {
                s_copiedSensors = crac.GUID;
            }
        }

        private void copyVFDData(Dictionary<string, object> data)
        {
            // A VFD copy needs exactly one CRAC on VFD with a non-zero set point or flow rate. A
            // CRAC with both at zero is not taken.
            if (single(data) is Crac crac && crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator && (crac.VariableFrequencyDriveDataItem.PreTempUnit.Value != 0.0 || crac.VariableFrequencyDriveDataItem.FlowRate.Value != 0.0))
            {
                s_copiedVFD = crac.GUID;
            }
        }

        /// <summary>
        /// Asks whether targets that already have their own data should be overwritten. Returns
        /// false without asking when none of them do; otherwise returns true only on Yes.
        /// </summary>
        private static bool replaceOwn(Crac source, List<Crac> targets, Func<Crac, bool> hasOwn, string what)
        {
            List<Crac> own = targets.Where(hasOwn).ToList();
            if (own.Count == 0)
            {
                return false;
            }
            // At most four names are listed: with six such CRACs A to F, the text reads "A, B, C,
            // D and 2 more".
            string names = string.Join(", ", own.Take(4).Select(c => c.Name)) + (own.Count > 4 ? " and " + (own.Count - 4) + " more" : string.Empty);
            // The verb follows the count: "already has" for one CRAC, "already have" for more.
            string question = names + (own.Count == 1 ? " already has its own " : " already have their own ") + what + ".\n"
                + "Replace them with the ones copied from " + source.Name + "?";
            // Added only when some targets lack the data, because those are filled whatever the
            // answer is.
            if (own.Count < targets.Count)
            {
                question += "\nThe CRACs without any get them either way.";
            }
            return DaylightMessageBox.Show(question, Caption, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
                == System.Windows.Forms.DialogResult.Yes;
        }

        private void pasteSensorConnections(Dictionary<string, object> data)
        {
            Crac crac = copied(s_copiedSensors, false);
            if (crac is null)
            {
                return;
            }
            // The source is removed from the targets so it is never pasted onto itself or counted
            // in the question.
            List<Crac> targets = picked(data).Where(t => t != crac).ToList();
            bool replace = replaceOwn(crac, targets, t => t.AttachedSensorsGUID.Count != 0, "sensors");
            // Empty targets always get a Duplicate of the source's list; targets with sensors get
            // one only after a Yes. follow then aligns each changed target's sensor type and VFD
            // set point with the source.
            foreach (Crac target in targets)
            {
                if (target.AttachedSensorsGUID.Count == 0)
                {
                    target.AttachedSensorsGUID = crac.AttachedSensorsGUID.Duplicate(this.Context) as StringListComm;
                    follow(target, crac.SensorsType);
                }
                else if (replace)
                {
                    target.AttachedSensorsGUID = crac.AttachedSensorsGUID.Duplicate(this.Context) as StringListComm;
                    follow(target, crac.SensorsType);
                }
            }
        }

        private void pasteVFDData(Dictionary<string, object> data)
        {
            Crac crac = copied(s_copiedVFD, true);
            if (crac is null)
            {
                return;
            }
            List<Crac> targets = picked(data).Where(t => t != crac).ToList();
            bool replace = replaceOwn(crac, targets, t => t.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator, "VFD settings");
            foreach (Crac target in targets)
            {
                // A CRAC not yet on VFD is switched on and takes the source's VFD data, sensor
                // type and trigger criteria without being asked. A CRAC already on VFD takes them
                // only after a Yes. SensorsType is set directly rather than through follow, since
                // the set point arrives with the duplicated VFD data.
                if (target.AirFlowSpecificationMethod.Value != (int)AirFlowSpecification.VFDDataGenerator)
                {
                    target.AirFlowSpecificationMethod.Value = (int)AirFlowSpecification.VFDDataGenerator;
                    target.CoolingMethod.Value = (int)CracCoolingMethod.SupplyTemperature;
                    target.VariableFrequencyDriveDataItem = crac.VariableFrequencyDriveDataItem.Duplicate();
                    target.SensorsType = crac.SensorsType;
                    target.TrigCriteria = crac.TrigCriteria;
                }
                else if (replace)
                {
                    target.VariableFrequencyDriveDataItem = crac.VariableFrequencyDriveDataItem.Duplicate();
                    target.SensorsType = crac.SensorsType;
                    target.TrigCriteria = crac.TrigCriteria;
                }
                // Cleared for every target, including one left unchanged after a No.
                target.VFDInitialised = false;
            }
        }

        private void removeConnections(Dictionary<string, object> data)
        {
            // Only selected CRACs that have sensors count. With none, the method returns without
            // asking.
            List<Crac> targets = picked(data).Where(t => t.AttachedSensorsGUID.Count != 0).ToList();
            if (targets.Count == 0)
            {
                return;
            }
            string question = targets.Count == 1
                ? "Disconnect all sensors from " + targets[0].Name + "?"
                : "Disconnect all sensors from " + targets.Count + " CRACs?";
            question += "\nA CRAC on VFD then has nothing to follow until you connect sensors again.";
            // No is the default button, so pressing Enter keeps the connections.
            if (DaylightMessageBox.Show(question, Caption, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2)
                != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }
            // The sensors attached to the targets are gathered before the lists are cleared,
            // because afterwards nothing records which ones they were.
            var freed = new List<Sensor>();
            foreach (Sensor sensor in this.sensors())
            {
                if (targets.Any(t => t.AttachedSensorsGUID.Contains(sensor.GUID)))
                {
                    freed.Add(sensor);
                }
            }
            foreach (Crac crac in targets)
            {
                crac.AttachedSensorsGUID.ClearAll();
            }
            // A freed sensor becomes available again only if no CRAC, including ones not selected,
            // still lists its GUID.
            List<GeometryComm> cracs = this.populateCracList();
            foreach (Sensor sensor in freed)
            {
                if (!cracs.Any(c => ((Crac)c).AttachedSensorsGUID.Contains(sensor.GUID)))
                {
                    sensor.RSSensor_available = true;
                }
            }
        }

        private void close()
        {
            using (new CursorWait(false, false))
            {
                // With nothing selected and reference mode off, showHighlights turns every CRAC
                // and sensor highlight off.
                this.m_selected.Clear();
                this.m_reference = false;
                this.showHighlights();
                // Restores the alpha values recorded when Load faded the geometry, after the
                // highlights have been cleared.
                this.ghost(false);
            }
        }
    }
}
