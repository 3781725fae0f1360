/*
 * Holds the script's working state (the dynamic application, package and room handles, the CoolSim
 * document and per-type lists of model objects) and derives sets of sensor GUIDs from it.
 * referenceSensorGuids reads names from the room's attached-object list. cracSensorGuids gathers
 * attached sensor GUIDs across every Crac under the document root. vfdSensorProblems combines the
 * sensor and Crac lists with a document-wide sensor lookup to report variable-frequency-drive
 * units that have no room-assigned sensor, so m_sensorContainer, m_cracContainer and m_doc must be
 * filled first.
 */
using System;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Graphics.Interfaces;
using System.Collections.Generic;
using System.Linq;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.RSFLib;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.Comm.Gui;
using Welvoro.CoolSim;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        private dynamic m_app;
        private CoolSimDoc m_doc;
        private dynamic m_package;
        private dynamic m_room;
        private List<IBlock> m_blockContainer;
        private List<Crac> m_cracContainer;
        private List<GeometryGroup> m_geometryGroupContainer;
        private List<Sensor> m_sensorContainer;
        private List<VelocityIO> m_velocityIOContainer;
        private List<NewDuct> m_ductContainer;
        private List<RackRow> m_rackContainer;
        private List<TileRow> m_tileContainer;
        private List<Baffle> m_baffleContainer;
        private List<Grill> m_grillContainer;
        private List<Cutout> m_cableContainer;
        private List<SupplementalCooler> m_supCoolContainer;
        private object m_unitsModule;
        private object m_energyFormData = null;
        private object m_advPostData = null;
        private object m_cracFailureAnalysisData = null;
        private bool m_ceilReturn = false;
        private bool m_plenumSupply = false;
        private object m_mesh;
        private Dictionary<string, object> m_grid = new Dictionary<string, object>();
        private dynamic m_density = null;
        private dynamic m_cnt = null;
        /// <summary>
        /// Starts as six zero fields separated by pipes.
        /// </summary>
        private string m_strTotalCracs = "0|0|0|0|0|0";
        private int m_tileAdTileCount = 0;

        private HashSet<string> referenceSensorGuids()
        {
            var referenced = new HashSet<string>();

            // m_room must hold a Room, or this cast throws.
            var roomGeometry = (Room)m_room;
            StringListComm sensorList = roomGeometry.AttachedObjectsList;
            // A null attached list yields an empty set rather than an error.
            if (sensorList != null)
            {
                foreach (StringComm item in sensorList)
                    referenced.Add(item.Name);
            }

            return referenced;
        }

        private HashSet<string> cracSensorGuids(ICommContext context)
        {
            var cracAttached = new HashSet<string>();
            var cracs = m_doc.GetChildrenUnderRoot<Crac>(context);
            foreach (var crac in cracs)
            {
                StringListComm cracSensors = crac.AttachedSensorsGUID;
                // Cracs without an attached list are skipped, and a GUID shared by several Cracs
                // appears once because the result is a set.
                if (cracSensors == null) continue;
                foreach (StringComm item in cracSensors)
                    cracAttached.Add(item.Name);
            }
            return cracAttached;
        }

        private string vfdSensorProblems(ICommContext context)
        {
            // Sensors already in m_sensorContainer are the ones that count as assigned to the
            // room.
            var roomAttached = new HashSet<string>();
            foreach (var sensor in m_sensorContainer)
                roomAttached.Add(sensor.GUID);

            // On duplicate GUIDs the later sensor replaces the earlier one; the lookup only serves
            // to name sensors outside the room.
            var sensorsByGuid = new Dictionary<string, Sensor>();
            var sensors = m_doc.GetChildrenUnderRoot<Sensor>(context);
            foreach (var sensor in sensors)
                sensorsByGuid[sensor.GUID] = sensor;

            var problems = new List<string>();
            foreach (var crac in m_cracContainer)
            {
                if (crac.AirFlowSpecificationMethod.Value != (int)AirFlowMethod.VariableFrequencyDrive)
                    continue;
                var active = new List<string>();
                var inactive = new List<string>();
                bool assignedToRoom = false;
                StringListComm cracSensors = crac.AttachedSensorsGUID;
                if (cracSensors != null)
                {
                    foreach (StringComm item in cracSensors)
                    {
                        // Any attached GUID in the room set marks the Crac as assigned. Others are
                        // sorted by IsGeometryActive, and GUIDs matching no sensor are dropped.
                        // For example, an active non-room sensor B plus an unknown GUID C gives
                        // active [B] and inactive [], and a problem entry is added.
                        if (roomAttached.Contains(item.Name))
                            assignedToRoom = true;
                        else if (sensorsByGuid.TryGetValue(item.Name, out var sensor))
                            (sensor.IsGeometryActive ? active : inactive).Add(sensor.Name);
                    }
                }
                if (!assignedToRoom)
                    problems.Add(VfdRules.NoneInRun(crac.Name, active, inactive));
            }
            // Messages are separated by a blank line, and null rather than an empty string means
            // every VFD Crac has a room sensor.
            return problems.Count > 0 ? string.Join("\n\n", problems) : null;
        }
    }
}
