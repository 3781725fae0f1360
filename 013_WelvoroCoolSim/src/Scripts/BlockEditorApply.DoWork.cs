using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
namespace Welvoro.CoolSim.Scripts
{
public partial class BlockEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Public and parameterless, and it does no setup of its own.
        /// </summary>
        public BlockEditorApply()
        {
        }

        /// <summary>
        /// Writes the editor's values back to the block. With "DoTranslationApplyOnly" only the
        /// centre moves to the start point, with "DoTranslationAndSizeApplyOnly" the size follows
        /// the end points too; otherwise a cylinder also takes its diameter, a regular polygon its
        /// side count and an irregular one its vertex table, each scaled to a dimension typed
        /// across its axis, before the size and centre are written. A requested repair runs last,
        /// and the editor is refreshed from the edited copy.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid aid = target.GetGuiAid();
            dynamic block = aid.GetFrontCopy(context);
            if (!CommFactory.IsOfType(block.GetType(), "IBlock") || CommFactory.IsOfType(block.GetType(), "PDU"))
                return;

            EditorSnap.Apply(aid, block, context);

            bool translationOnly = Py.Truth(EditorAid.Temp(aid, "DoTranslationApplyOnly", context).Value);
            string[] axes = { "X", "Y", "Z" };
            double[] sizes = new double[3], ratios = new double[3];
            for (int i = 0; i < 3; i++)
            {
                // The end point fields hold the dimensions; only the centre moves when the size
                // is kept.
                sizes[i] = translationOnly ? (double)block.Size[i].Value : (double)EditorAid.Temp(aid, "End Point " + axes[i], context).Value;
                if (sizes[i] <= 0)
                    sizes[i] = block.Size[i].Value;
                ratios[i] = sizes[i] / block.Size[i].Value;
            }

            bool partial = translationOnly || Py.Truth(EditorAid.Temp(aid, "DoTranslationAndSizeApplyOnly", context).Value);
            if (!partial)
            {
                // The shape's own values follow a dimension typed across its axis (a and b), and
                // the other dimension across follows the shape.
                int axis = (int)(block is CylindricalBlock ? block.CylinderAxis : block is CoolSimPolygonBlock ? block.ExtrusionAxis : AxisDirection.Y) % 3;
                int a = axis == 0 ? 1 : 0, b = axis == 2 ? 1 : 2;
                double ratio = ratios[a] != 1 ? ratios[a] : ratios[b];
                if (block is CylindricalBlock)
                {
                    double diameter = ratio != 1 ? ratio * block.Size[a].Value : EditorAid.Temp(aid, "DynamicFloat1", context).Value;
                    if (diameter > 0)
                        block.CylinderRadius.Value = 0.5 * (sizes[a] = sizes[b] = diameter);
                    block.CylinderHeight.Value = sizes[axis];
                }
                else if (block is RegularPolygonBlock)
                {
                    int sides = (int)EditorAid.Temp(aid, "NumberOfVerts", context).Value;
                    if (sides >= 3)
                        block["NumberOfVertices"].Value = sides;
                    block.UpdateVertices(context);
                    block["Edge Length"].Value *= ratio;
                    sizes[a] = ratio * block.Size[a].Value;
                    sizes[b] = ratio * block.Size[b].Value;
                }
                else if (block is IrregularPolygonBlock)
                {
                    dynamic table = EditorAid.Temp(aid, "Vertex List Advanced", context);
                    if (table.Count >= 3)
                    {
                        bool absolute = Py.Truth(EditorAid.Temp(aid, "Absolute Values", context).Value);
                        dynamic vertices = absolute ? block.AbsoluteVertices : block.Vertices;
                        vertices.ClearAll();
                        foreach (dynamic vertex in table)
                            vertices.Add(vertex.Duplicate(vertex.Name));
                        if (absolute)
                            block.UpdateVerticesFromAbsolute(context);
                    }
                    foreach (dynamic vertex in block.Vertices)
                    {
                        vertex.X.Value *= ratios[a];
                        vertex.Y.Value *= ratios[b];
                    }
                    block.UpdateAbsoluteVertices(context);
                }
            }
            for (int i = 0; i < 3; i++)
            {
                if (!translationOnly)
                    EditorAid.Data(aid, "Size." + axes[i], context).Value = sizes[i];
                EditorAid.Data(aid, "Transform.Translation." + axes[i], context).Value = EditorAid.Temp(aid, "Start Point " + axes[i], context).Value + 0.5 * sizes[i];
            }
            EditorAid.Temp(aid, "DoTranslationApplyOnly", context).Value = false;
            EditorAid.Temp(aid, "DoTranslationAndSizeApplyOnly", context).Value = false;
            EditorAid.Temp(aid, "AbsoluteValueChanged", context).Value = false;

            if (Py.Truth(EditorAid.Temp(aid, "DoImmediateRepair", context).Value))
            {
                EditorAid.Temp(aid, "DoImmediateRepair", context).Value = false;
                block.Repair(new Dictionary<string, dynamic>(), context);
            }
            aid.ScriptRequestsRefresh = false;
            aid.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
