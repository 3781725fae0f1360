using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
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
        /// side count and an irregular one its vertex table. A requested repair runs last, and the
        /// editor is refreshed from the edited copy.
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
            for (int i = 0; i < 3; i++)
            {
                double start = EditorAid.Temp(aid, "Start Point " + axes[i], context).Value;
                // The end point fields hold the dimensions; only the centre moves when the size
                // is kept.
                double size = translationOnly ? (double)block.Size[i].Value : (double)EditorAid.Temp(aid, "End Point " + axes[i], context).Value;
                if (size <= 0)
                    size = block.Size[i].Value;
                if (!translationOnly)
                    EditorAid.Data(aid, "Size." + axes[i], context).Value = size;
                EditorAid.Data(aid, "Transform.Translation." + axes[i], context).Value = start + 0.5 * size;
            }

            bool partial = translationOnly || Py.Truth(EditorAid.Temp(aid, "DoTranslationAndSizeApplyOnly", context).Value);
            if (!partial)
            {
                if (block is CylindricalBlock)
                {
                    double diameter = EditorAid.Temp(aid, "DynamicFloat1", context).Value;
                    if (diameter > 0)
                        block.CylinderRadius.Value = 0.5 * diameter;
                }
                else if (block is RegularPolygonBlock)
                {
                    int sides = (int)EditorAid.Temp(aid, "NumberOfVerts", context).Value;
                    if (sides >= 3)
                        block["NumberOfVertices"].Value = sides;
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
                        else
                            block.UpdateAbsoluteVertices(context);
                    }
                }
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
