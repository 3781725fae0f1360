/*
 * Supplies the Crac unit's field lists for listing, filtering and where-by queries, seeds its
 * variable-frequency-drive and fan-curve tables with default rows, and edits its flow-direction
 * vectors in place. A static table, keyed by flow type, holds the allowed pairs of front-flow
 * direction and flow direction. MoveFlows steps through that table by a cycle number, then
 * redistributes and rebuilds the returns and supplies. The reversing and swapping methods flip or
 * exchange vector components, and ReverseFlows also mirrors each return and supply normal.
 * initializeMoveData must have filled the shared static table before MoveFlows runs, since
 * MoveFlows indexes it without a check.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using System;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Comms
{
    public partial class Crac : GeometryBrickComm
    {

        /// <summary>
        /// Field names returned for listing, in this fixed order. A new list is built on each call,
        /// so a caller can change it without affecting later calls.
        /// </summary>
        protected override List<string> getListableFields()
        {
            return new List<string>()
            {
                "GUID",
                "MakerName",
                "ModelName",
                "ModelGroupName",
                "Cooling Capacity",
                "Flow Rate",
                "Supply Temperature",
                "Thermostat Temperature",
                "Temperature Drop",
                "Flow",
                "Size",
                "ModificationDate",
                
            };
        }

        /// <summary>
        /// Filtering uses just three fields: the unit type, its flow type and its maker.
        /// </summary>
        protected override List<string> getFilterFields()
        {
            return new List<string>()
            {
                "Type",
                "Flow",
                "MakerName"
            };
        }

        /// <summary>
        /// Only type and flow are returned here, a narrower set than the column fields below.
        /// </summary>
        protected override List<string> getWhereByFields()
        {
            return new List<string>()
            {
                "Type",
                "Flow"
            };
        }

        protected override List<string> getWhereByColumnFields()
        {
            // Starts from the base class list and appends the Crac-specific fields, so the base
            // fields always come first.
            List<string> fields = base.getWhereByColumnFields();
            fields.Add("MakerName");
            fields.Add("ModelName");
            fields.Add("ModelGroupName");
            fields.Add("ModelRevision");
            fields.Add("Flow");
            fields.Add("Fan On");
            fields.Add("Coil On");
            fields.Add("Ceiling Extension");
            fields.Add("Size.X");
            fields.Add("Size.Z");
            fields.Add("Flow Rate");
            fields.Add("Thermostat Temperature");
            fields.Add("Cooling Capacity");
            fields.Add("Temperature Drop");
            fields.Add("Supply Temperature");

            // Front flow direction X and Z are added only for front-flow units. For upflow and
            // downflow units these two fields are left out of the list.
            if (Flow == FlowType.Frontflow)
            {
                fields.Add("Front Flow Direction.X");
                fields.Add("Front Flow Direction.Z");
            }

            return fields;
        }

        /// <summary>
        /// Builds the shared table of direction states for each flow type. In every pair, First is
        /// what MoveFlows writes to FrontFlowDirection and Second what it writes to FlowDirection.
        /// Calling it again replaces the dictionary with a new one rather than adding to it.
        /// </summary>
        static void initializeMoveData()
        {
            m_moveData = new Dictionary<FlowType, List<CBPair<CBTriple<double>, CBTriple<double>>>>();
            CBPair<CBTriple<double>, CBTriple<double>> frontFrontUp = new CBPair<CBTriple<double>, CBTriple<double>>();
            frontFrontUp.First = new CBTriple<double>(-1, 0, 0);
            frontFrontUp.Second = new CBTriple<double>(-1, 0, 0);
            CBPair<CBTriple<double>, CBTriple<double>> frontUp = new CBPair<CBTriple<double>, CBTriple<double>>();
            frontUp.First = new CBTriple<double>(0, 0, 1);
            frontUp.Second = new CBTriple<double>(0, 0, 1);
            CBPair<CBTriple<double>, CBTriple<double>> frontUpFront = new CBPair<CBTriple<double>, CBTriple<double>>();
            frontUpFront.First = new CBTriple<double>(1, 0, 0);
            frontUpFront.Second = new CBTriple<double>(1, 0, 0);
            CBPair<CBTriple<double>, CBTriple<double>> frontUpBack = new CBPair<CBTriple<double>, CBTriple<double>>();
            frontUpBack.First = new CBTriple<double>(0, 0, -1);
            frontUpBack.Second = new CBTriple<double>(0, 0, -1);
            CBPair<CBTriple<double>, CBTriple<double>> downFrontUp = new CBPair<CBTriple<double>, CBTriple<double>>();
            downFrontUp.First = new CBTriple<double>(0, -1, 0);
            downFrontUp.Second = new CBTriple<double>(0, -1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> downFrontFrontUp = new CBPair<CBTriple<double>, CBTriple<double>>();
            downFrontFrontUp.First = new CBTriple<double>(-1, 0, 0);
            downFrontFrontUp.Second = new CBTriple<double>(0, -1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> downFrontUpFront = new CBPair<CBTriple<double>, CBTriple<double>>();
            downFrontUpFront.First = new CBTriple<double>(0, 0, -1);
            downFrontUpFront.Second = new CBTriple<double>(0, -1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> downFrontUpBack = new CBPair<CBTriple<double>, CBTriple<double>>();
            downFrontUpBack.First = new CBTriple<double>(0, 0, 1);
            downFrontUpBack.Second = new CBTriple<double>(0, -1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> downFrontUpUp = new CBPair<CBTriple<double>, CBTriple<double>>();
            downFrontUpUp.First = new CBTriple<double>(1, 0, 0);
            downFrontUpUp.Second = new CBTriple<double>(0, -1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> upFront = new CBPair<CBTriple<double>, CBTriple<double>>();
            upFront.First = new CBTriple<double>(1, 0, 0);
            upFront.Second = new CBTriple<double>(0, 1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> upUp = new CBPair<CBTriple<double>, CBTriple<double>>();
            upUp.First = new CBTriple<double>(0, 0, 1);
            upUp.Second = new CBTriple<double>(0, 1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> upBack = new CBPair<CBTriple<double>, CBTriple<double>>();
            upBack.First = new CBTriple<double>(0, 0, -1);
            upBack.Second = new CBTriple<double>(0, 1, 0);
            CBPair<CBTriple<double>, CBTriple<double>> upFrontBack = new CBPair<CBTriple<double>, CBTriple<double>>();
            upFrontBack.First = new CBTriple<double>(-1, 0, 0);
            upFrontBack.Second = new CBTriple<double>(0, 1, 0);

            // Frontflow has four horizontal states in which both vectors are equal, turning
            // through -X, +Z, +X and -Z in list order.
            m_moveData[FlowType.Frontflow] = new List<CBPair<CBTriple<double>, CBTriple<double>>>();
            m_moveData[FlowType.Frontflow].Add(frontFrontUp);
            m_moveData[FlowType.Frontflow].Add(frontUp);
            m_moveData[FlowType.Frontflow].Add(frontUpFront);
            m_moveData[FlowType.Frontflow].Add(frontUpBack);

            // Downflow keeps the flow pointing down at (0,-1,0), while the front goes through -Y,
            // -X, -Z, +X and +Z. The add order differs from the order the locals are declared in,
            // and it is this list order that MoveFlows cycles through.
            m_moveData[FlowType.Downflow] = new List<CBPair<CBTriple<double>, CBTriple<double>>>();
            m_moveData[FlowType.Downflow].Add(downFrontUp);
            m_moveData[FlowType.Downflow].Add(downFrontFrontUp);
            m_moveData[FlowType.Downflow].Add(downFrontUpFront);
            m_moveData[FlowType.Downflow].Add(downFrontUpUp);
            m_moveData[FlowType.Downflow].Add(downFrontUpBack);

            // Upflow keeps the flow pointing up at (0,1,0), while the front goes through +X, +Z,
            // -Z and -X.
            m_moveData[FlowType.Upflow] = new List<CBPair<CBTriple<double>, CBTriple<double>>>();
            m_moveData[FlowType.Upflow].Add(upFront);
            m_moveData[FlowType.Upflow].Add(upUp);
            m_moveData[FlowType.Upflow].Add(upBack);
            m_moveData[FlowType.Upflow].Add(upFrontBack);
        }

        /// <summary>
        /// Switches the air flow specification method to 2 and replaces the whole drive table with
        /// eight new rows.
        /// </summary>
        public void InitializeVFDData()
        {
            this.AirFlowSpecificationMethod.Value = 2;
            this.VariableFrequencyDriveData.ClearAllData();
            
            // Units depend on SensorsType: pressure rows use Pa and temperature rows use K. For
            // any other sensor type, the PreTempUnit quantity and units stay as the new item has
            // them.
            for(int i = 0; i < 8; i++)
            {
                VariableFrequencyDriveDataItem item = new VariableFrequencyDriveDataItem();
                if (SensorsType == SensorType.PressureType)
                {
                    item.PreTempUnit.Quantity = "Pressure";
                    item.PreTempUnit.PreferredUnits = "Pa";

                }
                else if (SensorsType == SensorType.TemperatureType)
                {
                    item.PreTempUnit.Quantity = "Temperature";
                    item.PreTempUnit.PreferredUnits = "K";
                }

                item.FlowRate.Quantity = "VolumeFlowRate";
                item.FlowRate.PreferredUnits = "m3/s";

                this.VariableFrequencyDriveData.AddDataItem(item);
            }

            // Once the rows exist, each of the eight gets 1 for both the sensor value and the flow
            // rate. GetItem relies on the eight rows just added at indices 0 to 7.
            var v0 = this.VariableFrequencyDriveData.GetItem(0);
            v0.PreTempUnit.Value = 1.0;
            v0.FlowRate.Value = 1;

            var v1 = this.VariableFrequencyDriveData.GetItem(1);
            v1.PreTempUnit.Value = 1.0;
            v1.FlowRate.Value = 1;

            var v2 = this.VariableFrequencyDriveData.GetItem(2);
            v2.PreTempUnit.Value = 1.0;
            v2.FlowRate.Value = 1;

            var v3 = this.VariableFrequencyDriveData.GetItem(3);
            v3.PreTempUnit.Value = 1.0;
            v3.FlowRate.Value = 1;

            var v4 = this.VariableFrequencyDriveData.GetItem(4);
            v4.PreTempUnit.Value = 1.0;
            v4.FlowRate.Value = 1;

            var v5 = this.VariableFrequencyDriveData.GetItem(5);
            v5.PreTempUnit.Value = 1.0;
            v5.FlowRate.Value = 1;

            var v6 = this.VariableFrequencyDriveData.GetItem(6);
            v6.PreTempUnit.Value = 1.0;
            v6.FlowRate.Value = 1;

            var v7 = this.VariableFrequencyDriveData.GetItem(7);
            v7.PreTempUnit.Value = 1.0;
            v7.FlowRate.Value = 1;


        }
        /// <summary>
        /// Sets the method to 2 like InitializeVFDData, but builds one item and assigns it to
        /// VariableFrequencyDriveDataItem instead of filling the table, so the eight-row table is
        /// neither cleared nor changed.
        /// </summary>
        public void InitializeVFDEditorData()
        {
            this.AirFlowSpecificationMethod.Value = 2;

            VariableFrequencyDriveDataItem item = new VariableFrequencyDriveDataItem();
            // The default sensor value follows the sensor type: 7.473 Pa for pressure and
            // 297.038889 K for temperature. Other sensor types leave the quantity, units and value
            // unset here.
            if (SensorsType == SensorType.PressureType)
            {
                item.PreTempUnit.Quantity = "Pressure";
                item.PreTempUnit.PreferredUnits = "Pa";
                item.PreTempUnit.Value = 7.473;
            }
            else if (SensorsType == SensorType.TemperatureType)
            {
                item.PreTempUnit.Quantity = "Temperature";
                item.PreTempUnit.PreferredUnits = "K";
                item.PreTempUnit.Value = 297.038889;
            }

            // The flow rate of 1.5104 m3/s is the same as the first fan-curve point of a
            // non-front-flow unit in InitializeFanCurveData.
            item.FlowRate.Quantity = "VolumeFlowRate";
            item.FlowRate.PreferredUnits = "m3/s";
            item.FlowRate.Value = 1.5104;

            this.VariableFrequencyDriveDataItem = item;
            
        }


        /// <summary>
        /// Switches the air flow specification method to 1 and rebuilds the fan curve as eight
        /// points, each pairing a pressure jump with a flow rate.
        /// </summary>
        public void InitializeFanCurveData()
        {
            this.AirFlowSpecificationMethod.Value = 1;

            this.FanCurveData.ClearAllData();
            for (int i = 0; i < 8; i++)
            {
                FanCurveDataItem item = new FanCurveDataItem();
                item.PressureJump.Quantity = "Pressure";
                item.PressureJump.PreferredUnits = "Pa";

                item.FlowRate.Quantity = "VolumeFlowRate";
                item.FlowRate.PreferredUnits = "m3/s";

                this.FanCurveData.AddDataItem(item);
            }


            // Both branches use the same eight pressure jumps, from 199.28 up to 373.65 Pa, and
            // differ only in flow rate. Non-front-flow units get 1.5104 down to 0.472 m3/s, and
            // front-flow units get 2.2656 down to 0.708 m3/s. In both curves a higher pressure
            // jump goes with a lower flow rate.
            if (Flow != FlowType.Frontflow)
            {
                var v0 = this.FanCurveData.GetItem(0);
                v0.PressureJump.Value = 199.28;
                v0.FlowRate.Value = 1.5104;

                var v1 = this.FanCurveData.GetItem(1);
                v1.PressureJump.Value = 216.717;
                v1.FlowRate.Value = 1.4632;

                var v2 = this.FanCurveData.GetItem(2);
                v2.PressureJump.Value = 231.663;
                v2.FlowRate.Value = 1.416;

                var v3 = this.FanCurveData.GetItem(3);
                v3.PressureJump.Value = 249.1;
                v3.FlowRate.Value = 1.3688;

                var v4 = this.FanCurveData.GetItem(4);
                v4.PressureJump.Value = 266.537;
                v4.FlowRate.Value = 1.2272;

                var v5 = this.FanCurveData.GetItem(5);
                v5.PressureJump.Value = 281.483;
                v5.FlowRate.Value = 0.944;

                var v6 = this.FanCurveData.GetItem(6);
                v6.PressureJump.Value = 298.92;
                v6.FlowRate.Value = 0.708;

                var v7 = this.FanCurveData.GetItem(7);
                v7.PressureJump.Value = 373.65;
                v7.FlowRate.Value = 0.472;
            }
            else
            {
                var v0 = this.FanCurveData.GetItem(0);
                v0.PressureJump.Value = 199.28;
                v0.FlowRate.Value = 2.2656;

                var v1 = this.FanCurveData.GetItem(1);
                v1.PressureJump.Value = 216.717;
                v1.FlowRate.Value = 2.124;

                var v2 = this.FanCurveData.GetItem(2);
                v2.PressureJump.Value = 231.663;
                v2.FlowRate.Value = 1.888;

                var v3 = this.FanCurveData.GetItem(3);
                v3.PressureJump.Value = 249.1;
                v3.FlowRate.Value = 1.5104;

                var v4 = this.FanCurveData.GetItem(4);
                v4.PressureJump.Value = 266.537;
                v4.FlowRate.Value = 1.3688;

                var v5 = this.FanCurveData.GetItem(5);
                v5.PressureJump.Value = 281.483;
                v5.FlowRate.Value = 1.18;

                var v6 = this.FanCurveData.GetItem(6);
                v6.PressureJump.Value = 298.92;
                v6.FlowRate.Value = 0.944;

                var v7 = this.FanCurveData.GetItem(7);
                v7.PressureJump.Value = 373.65;
                v7.FlowRate.Value = 0.708;
            }
        }

        /// <summary>
        /// Reports whether the unit already sits in the given table state. Each current component
        /// is cast to int, which truncates toward zero, and compared to the truncated entry, and
        /// all six must match. For example, a front X of 0.9 truncates to 0, so it matches an entry
        /// with X = 0 but not one with X = 1.
        /// </summary>
        private bool testMoveData(CBPair<CBTriple<double>, CBTriple<double>> data)
        {
            int front_x = (int)FrontFlowDirection.X.Value;
            int front_y = (int)FrontFlowDirection.Y.Value;
            int front_z = (int)FrontFlowDirection.Z.Value;

            int flow_x = (int)FlowDirection.X.Value;
            int flow_y = (int)FlowDirection.Y.Value;
            int flow_z = (int)FlowDirection.Z.Value;

            if ((int)data.First.First == front_x &&
                (int)data.First.Second == front_y &&
                (int)data.First.Third == front_z &&
                (int)data.Second.First == flow_x &&
                (int)data.Second.Second == flow_y &&
                (int)data.Second.Third == flow_z)
            {
                return true;
            }

            return false;

        }




        /// <summary>
        /// Moves the unit to another direction state for its flow type, chosen by cycle. The index
        /// is cycle modulo the list length: for Downflow (five entries) and cycle 7 the index is 2,
        /// giving front (0,0,-1) and flow (0,-1,0). If the unit is already in that state, the index
        /// steps once more with wraparound, to 3 here, so the chosen state differs from the current
        /// one. C# % keeps the sign of cycle, so a negative cycle yields a negative index.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void MoveFlows(int cycle, ICommContext context)
        {
            double front_x = FrontFlowDirection.X.Value;
            double front_y = FrontFlowDirection.Y.Value;
            double front_z = FrontFlowDirection.Z.Value;

            double flow_x = FlowDirection.X.Value;
            double flow_y = FlowDirection.Y.Value;
            double flow_z = FlowDirection.Z.Value;

            // The lookup requires the static table to be filled and to hold an entry for the
            // current Flow, or the dictionary access throws.
            int count = m_moveData[Flow].Count;
            int move_index = cycle % count;
            CBPair<CBTriple<double>, CBTriple<double>> data = m_moveData[Flow][move_index];
            if(testMoveData(data))
            {
                move_index = ++move_index % count;
            }
            // Both vectors are overwritten from the chosen entry: First goes to FrontFlowDirection
            // and Second to FlowDirection.
            this.FrontFlowDirection.X.Value = m_moveData[Flow][move_index].First.First;
            this.FrontFlowDirection.Y.Value = m_moveData[Flow][move_index].First.Second;
            this.FrontFlowDirection.Z.Value = m_moveData[Flow][move_index].First.Third;
            this.FlowDirection.X.Value = m_moveData[Flow][move_index].Second.First;
            this.FlowDirection.Y.Value = m_moveData[Flow][move_index].Second.Second;
            this.FlowDirection.Z.Value = m_moveData[Flow][move_index].Second.Third;

            // Returns and supplies are redistributed using their existing counts and only then
            // rebuilt, so each rebuild follows the redistribution made for the new directions.
            AutoDistributeReturns(Returns.Count, context);
            AutoDistributeSupplies(Supplies.Count, context);

            RebuildReturns(context);
            RebuildSupplies(context);

        }


        /// <summary>
        /// Reverses the unit's flow as a whole. Which main vector flips depends on the flow type:
        /// FlowDirection for front flow, UpFlowDirection for upflow, and neither for downflow.
        /// FrontFlowDirection is negated in every case, and so is the normal of each return and
        /// supply child.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void ReverseFlows(ICommContext context)
        {
            if (Flow == FlowType.Frontflow)
            {
                this.FlowDirection.X.Value = this.FlowDirection.X.Value * -1;
                this.FlowDirection.Y.Value = this.FlowDirection.Y.Value * -1;
                this.FlowDirection.Z.Value = this.FlowDirection.Z.Value * -1;
            }
            else if (Flow == FlowType.Upflow)
            {
                this.UpFlowDirection.X.Value = this.UpFlowDirection.X.Value * -1;
                this.UpFlowDirection.Y.Value = this.UpFlowDirection.Y.Value * -1;
                this.UpFlowDirection.Z.Value = this.UpFlowDirection.Z.Value * -1;
            }

            this.FrontFlowDirection.X.Value = this.FrontFlowDirection.X.Value * -1;
            this.FrontFlowDirection.Y.Value = this.FrontFlowDirection.Y.Value * -1;
            this.FrontFlowDirection.Z.Value = this.FrontFlowDirection.Z.Value * -1;

            // Both child lists are gathered before any normal is flipped. Each child's translation
            // is recomputed right after its own normal changes, so it is based on the reversed
            // normal.
            List<ReturnSupply> returns = Returns.GetCommChildren<ReturnSupply>(false);
            List<ReturnSupply> supplies = Supplies.GetCommChildren<ReturnSupply>(false);

            foreach(ReturnSupply r in returns)
            {
                r.Normal.X.Value = r.Normal.X.Value * -1;
                r.Normal.Y.Value = r.Normal.Y.Value * -1;
                r.Normal.Z.Value = r.Normal.Z.Value * -1;
                r.UpdateTranslationFromBoundaryOffsets(context);
            }

            foreach (ReturnSupply s in supplies)
            {
                s.Normal.X.Value = s.Normal.X.Value * -1;
                s.Normal.Y.Value = s.Normal.Y.Value * -1;
                s.Normal.Z.Value = s.Normal.Z.Value * -1;

                s.UpdateTranslationFromBoundaryOffsets(context);

            }



        }

        /// <summary>
        /// For non-front-flow units only, exchanges the X and Z components of FrontFlowDirection,
        /// turning (1,0,0) into (0,0,1), and leaves Y as it is. When X and Z are both close to
        /// zero, as for a front of (0,-1,0), nothing changes. Front-flow units are never changed.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void SwapAlignment(ICommContext context)
        {
            if (Flow != FlowType.Frontflow)
            {
                if (!NumericUtilities.CompareIsClose(FrontFlowDirection.X.Value, 0) || !NumericUtilities.CompareIsClose(FrontFlowDirection.Z.Value, 0))
                {
                    double temp = FrontFlowDirection.Z.Value;
                    FrontFlowDirection.Z.Value = FrontFlowDirection.X.Value;
                    FrontFlowDirection.X.Value = temp;
                }
            }

        }

        /// <summary>
        /// Negates only FlowDirection. Unlike ReverseFlows, it leaves FrontFlowDirection, the
        /// returns and the supplies as they are.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void ReverseFlowDirection(ICommContext context)
        {
            FlowDirection.X.Value = FlowDirection.X.Value * -1;
            FlowDirection.Y.Value = FlowDirection.Y.Value * -1;
            FlowDirection.Z.Value = FlowDirection.Z.Value * -1;
        }

        /// <summary>
        /// Negates only FrontFlowDirection, without touching the other vectors or any return or
        /// supply normal.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void ReverseFrontFlowDirection(ICommContext context)
        {
            FrontFlowDirection.X.Value = FrontFlowDirection.X.Value * -1;
            FrontFlowDirection.Y.Value = FrontFlowDirection.Y.Value * -1;
            FrontFlowDirection.Z.Value = FrontFlowDirection.Z.Value * -1;
        }

        /// <summary>
        /// Delegates to ReverseFlows, so it also flips FrontFlowDirection and every return and
        /// supply normal. On a front-flow unit it flips FlowDirection rather than UpFlowDirection.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void ReverseUpFlowDirection(ICommContext context)
        {
            ReverseFlows(context);
            
        }

        /// <summary>
        /// Also a plain call to ReverseFlows, so it performs the same full reversal as
        /// ReverseUpFlowDirection instead of exchanging components.
        /// </summary>
        [LaunchableMethod("CRAC")]
        public virtual void SwapFrontFlowDirection(ICommContext context)
        {
            ReverseFlows(context);
        }


    }
}
