/*
 * Backs a pump editor dialog: Load takes the selected pump from the context and sends its name,
 * modelling method label and electric power to the view. Later commands from the view edit that
 * same pump. Load must run first, since every handler reads m_pump. Edits are written straight
 * into the pump and mark the root document changed, and results go back to the view as model
 * property changed events. createLines also draws connection lines from the pump to each attached
 * object.
 */
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.ViewSpec;
using Welvoro.Comm.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using CanvasLineManager = Welvoro.Comm.Graphics.ViewSpec.CanvasLineManager;

namespace Welvoro.CoolSim.Forms.Models
{
    public class PumpEditorModel : ModelBase
    {
        private Pump m_pump;

        /// <summary>
        /// Held only in this model: populateData reports its current value rather than reading one
        /// from the pump, and updateModellingMethod is what sets it.
        /// </summary>
        private ModellingMethod m_modellingMethod;
        private double m_electricPowerPerUnitFlow;

        public PumpEditorModel(ICommContext context) : base(context)
        {
        }

        /// <summary>
        /// Dispatches on the command name, and names not listed are ignored. Any exception,
        /// including those rewrapped by updateData, goes to the application's message library with
        /// this context instead of reaching the caller.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateName":
                        updateName(args.Data);
                        break;
                    case "UpdateModellingMethod":
                        updateModellingMethod(args.Data);
                        break;
                    case "UpdateData":
                        updateData(args.Data);
                        break;
                    case "CreateLines":
                        createLines();
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        public override void Load()
        {
            // If the item is missing or is not a Pump, m_pump keeps whatever it held before, so
            // only a model that has never loaded a pump throws here.
            object selectedComm = Context.GetDataItem("SelectedPump");
            if (selectedComm is Pump)
            {
                m_pump = selectedComm as Pump;
            }

            if (m_pump is null)
            {
                throw new Exception("Invalid Input Data");
            }
            populateData();
        }

        private void populateData()
        {           
            m_electricPowerPerUnitFlow = 0.0;
            m_electricPowerPerUnitFlow = m_pump.ElectricPower.Value;

            // These keys are what the view receives with UpdateAndShowDialog; the method is sent
            // as its display label, not as the enum value.
            Dictionary<string, object> data = new Dictionary<string, object>
            {
                { "PumpName", m_pump.Name},
                {"ModellingMethod", getModellingMethodString(m_modellingMethod) },
                {"ElectricPowerData", m_electricPowerPerUnitFlow }
            };
            var commandArgs = CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, commandArgs);
        }

        /// <summary>
        /// A missing or non-string PumpName changes nothing, and an empty one fires Invalid without
        /// touching the pump; Refresh is fired afterwards in every case.
        /// </summary>
        private void updateName(Dictionary<string, object> data)
        {
            if (data.ContainsKey("PumpName") && data["PumpName"] is string)
            {
                string localName = (string)data["PumpName"];
                if (localName == "")
                {
                    var commandArgs = CreateCommandEventArgs("Invalid", new Dictionary<string, object>());
                    FireModelPropertyChanged(this, commandArgs);
                }
                else
                {
                    m_pump.Name = paraAllignedName(localName);
                    Context.CurrentRootDocument.DocumentHasChanged(Context);
                }
            }
            var args = CreateCommandEventArgs("Refresh", new Dictionary<string, object>());
            FireModelPropertyChanged(this, args);
        }

        private void updateModellingMethod(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("ModellingMethod") && data["ModellingMethod"] is string)
            {
                return;
            }

            // The label is normalised through the enum and back, so an unknown label such as "Foo"
            // comes back as "Electric Power Per Unit of Flow". Adding ReloadedModellingMethod to
            // the caller's dictionary throws if that key is already present.
            var convertedData = Convert.ToString(data["ModellingMethod"]);
            m_modellingMethod = getModellingMethodEnum(convertedData);
            data.Add("ReloadedModellingMethod", getModellingMethodString(m_modellingMethod));
            var args = CreateCommandEventArgs("ReloadModellingMethod", data);
            FireModelPropertyChanged(this, args);
        }

        /// <summary>
        /// Exact, case-sensitive match on the two display labels; anything else, including null,
        /// falls back to ElectricPowerPerUnitOfFlow.
        /// </summary>
        private ModellingMethod getModellingMethodEnum(string modellingMethod)
        {
            if (modellingMethod == "Electric Power Per Unit of Flow")
            {
                return ModellingMethod.ElectricPowerPerUnitOfFlow;
            }
            else if (modellingMethod == "Baseline Method")
            {
                return ModellingMethod.BaselineMethod;
            }
            else
            {
                return ModellingMethod.ElectricPowerPerUnitOfFlow;
            }
        }

        /// <summary>
        /// Inverse of getModellingMethodEnum for the two known members; any other value yields an
        /// empty string.
        /// </summary>
        private string getModellingMethodString(ModellingMethod modellingMethod)
        {
            string Type = "";

            switch (modellingMethod)
            {
                case ModellingMethod.ElectricPowerPerUnitOfFlow:
                Type = "Electric Power Per Unit of Flow";
                break;
                case ModellingMethod.BaselineMethod:
                Type = "Baseline Method";
                break;
            }

            return Type;
        }

        /// <summary>
        /// Writes the new value straight into the pump's ElectricPower and marks the document
        /// changed. Any failure, such as a missing key or a value that is not a double, is rethrown
        /// with an "Invalid Input Data." prefix followed by the original message.
        /// </summary>
        private void updateData(Dictionary<string, object> data)
        {
            try
            {
                if (data.ContainsKey("ElectricPowerPerUnitFlowData") || !(data["ElectricPowerPerUnitFlowData"] is double))
                {
                    double value = (double)data["ElectricPowerPerUnitFlowData"];
                    m_pump.ElectricPower.Value = value;
                    Context.CurrentRootDocument.DocumentHasChanged(Context);
                    data.Add("ReloadedElectricPowerPerUnitFlowData", value);
                    CreateCommandEventArgs("ReloadData", data);
                }
            }
            catch(Exception e)
            {
                throw new Exception("Invalid Input Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Gives the pump and each attached object four anchor points taken from its bounds and
        /// size, then asks CanvasLineManager for a line path between the pump's points and each
        /// object's points. With First (0,0,0), Second (2,4,6) and size (2,4,6), the points are out
        /// (1,4,0), left (0,4,3), right (2,4,3) and in (1,4,6).
        /// </summary>
        private void createLines()
        {
            GeometryComm pump = m_pump;
            CBTuple<DoubleTriple> pumpBounds = pump.GetBounds(Context);
            List<DoubleTriple> pumpPts = new List<DoubleTriple>();
            DoubleTriple pumpOutPt = default(DoubleTriple);
            pumpOutPt.X = pumpBounds.First.X + pump.Size.X.Value * 0.5;
            pumpOutPt.Y = pumpBounds.First.Y + pump.Size.Y.Value;
            pumpOutPt.Z = pumpBounds.First.Z;

            DoubleTriple pumpLeftPt = default(DoubleTriple);
            pumpLeftPt.X = pumpBounds.First.X;
            pumpLeftPt.Y = pumpBounds.First.Y + pump.Size.Y.Value;
            pumpLeftPt.Z = pumpBounds.First.Z + pump.Size.Z.Value * 0.5;

            DoubleTriple pumpRightPt = default(DoubleTriple);
            pumpRightPt.X = pumpBounds.Second.X;
            pumpRightPt.Y = pumpBounds.Second.Y;
            pumpRightPt.Z = pumpBounds.Second.Z - pump.Size.Z.Value * 0.5;

            DoubleTriple pumpInPt = default(DoubleTriple);
            pumpInPt.X = pumpBounds.Second.X - pump.Size.X.Value * 0.5;
            pumpInPt.Y = pumpBounds.Second.Y;
            pumpInPt.Z = pumpBounds.Second.Z;

            // The node points below are added in the same order (out, left, right, in), so
            // position i means the same anchor in both lists.
            pumpPts.Add(pumpOutPt);
            pumpPts.Add(pumpLeftPt);
            pumpPts.Add(pumpRightPt);
            pumpPts.Add(pumpInPt);

            // Without attached objects there is nothing to connect, so no line is created.
            if (pump.AttachedObjectsList.Count == 0 || pump.AttachedObjectsList.Count == 0)
            {
                return;
            }

            foreach(StringComm nodeId in pump.AttachedObjectsList)
            {
                // Attached objects are stored as id strings; each one is resolved through
                // SearchManager and cast to GeometryComm for its bounds and size.
                GeometryComm node = (GeometryComm)SearchManager.Instance.GetGuidById(nodeId.DisplayValue, Context);
                CBTuple<DoubleTriple> nodeBounds = node.GetBounds(Context);

                DoubleTriple outPt = default(DoubleTriple);
                outPt.X = nodeBounds.First.X + node.Size.X.Value * 0.5;
                outPt.Y = nodeBounds.First.Y + node.Size.Y.Value;
                outPt.Z = nodeBounds.First.Z;

                DoubleTriple leftPt = default(DoubleTriple);
                leftPt.X = nodeBounds.First.X;
                leftPt.Y = nodeBounds.First.Y + node.Size.Y.Value;
                leftPt.Z = nodeBounds.First.Z + node.Size.Z.Value * 0.5;

                DoubleTriple rightPt = default(DoubleTriple);
                rightPt.X = nodeBounds.Second.X;
                rightPt.Y = nodeBounds.Second.Y;
                rightPt.Z = nodeBounds.Second.Z - node.Size.Z.Value * 0.5;

                DoubleTriple inPt = default(DoubleTriple);
                inPt.X = nodeBounds.Second.X - node.Size.X.Value * 0.5;
                inPt.Y = nodeBounds.Second.Y;
                inPt.Z = nodeBounds.Second.Z;

                // A new list for each node, so each line passes only the points of its own node.
                List<DoubleTriple> nodePts = new List<DoubleTriple>();
                nodePts.Add(outPt);
                nodePts.Add(leftPt);
                nodePts.Add(rightPt);
                nodePts.Add(inPt);

                CanvasLineManager.Instance.CreateLinePath(pumpPts, nodePts, pumpBounds, nodeBounds, pump, node, Context, false);
            }
        }
    }
}
