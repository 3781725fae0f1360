/*
 * Writes baffles, ducts with their diffusers and intersecting baffles, and rectangular,
 * cylindrical and polygon blocks as text objects of the generated model, reading them from m_doc
 * and printing through the class's output helpers. Each object follows one call order:
 * StartObject, StartShape, shape values and a setunits line, EndShape, then object-level lines
 * such as vdepend or creation_order, and finally EndObject. Ducts hands each duct to ExportDuct,
 * which writes the duct block, its diffusers and then ExportDuctIntersectingData's resistances.
 * Blocks hands polygon blocks to ExportPoly.
 */
using System;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        /// <summary>
        /// Writes one object per baffle under the document root whose geometry is active; inactive
        /// ones emit nothing. A baffle with a zero angle becomes a shape_quad. Any other angle
        /// gives a shape_incline carrying two rotated corner points, a rotation axis, a sign and an
        /// angle. In both forms, a baffle that allows flow and has an open area above zero is
        /// written as a resistance with quadratic velocity dependence. Any other baffle is written
        /// as a plate.
        /// </summary>
        private void Baffles(ICommContext context)
        {
            var baffles = m_doc.GetActiveChildrenUnderRoot<Baffle>(context);

            foreach (var baffle in baffles)
            {


                if (!baffle.IsGeometryActive)
                {
                    continue;
                }

                // This angle drives the flat-or-incline choice below, and the incline path
                // reassigns it per plane.
                var angle = baffle.Transform.Angle.Value;

                // Only an angle of exactly zero takes the flat path; any other value, even a tiny
                // nonzero one, goes to the incline path.
                if (angle == 0)
                {
                    // Maps the baffle plane to the plane index written into the shape: YZ gives 0,
                    // XZ gives 1 and XY gives 2. Any other plane leaves -1.
                    int baffleType = -1;
                    if (baffle.Plane == BafflePlane.YZ)
                    {
                        baffleType = 0;
                    }
                    else if (baffle.Plane == BafflePlane.XZ)
                    {
                        baffleType = 1;
                    }
                    else if (baffle.Plane == BafflePlane.XY)
                    {
                        baffleType = 2;
                    }
                    
                    // Both conditions are needed for a resistance. A baffle with AllowFlow set but
                    // 0 percent open area is written as a plate instead.
                    if (baffle.AllowFlow.Value == true && baffle.PercentOpenArea.Value > 0)
                    {
                        StartObject("resistance", baffle.Name, "BAFFLE");
                        StartShape("body_shape", "shape_quad");

                        // SetValues fills the quad from the baffle and adds the plane index; the
                        // setunits line that follows declares those fields in metres.
                        SetValues(baffle, "plane {" + Py.Str(baffleType) + "}");

                        PrintIndented(
                            "setunits" +
                            " xoff m" +
                            " ys m" +
                            " zoff m" +
                            " yd m" +
                            " ye m" +
                            " iradius m" +
                            " xs m" +
                            " yoff m" +
                            " xd m" +
                            " thickness m" +
                            " zs m" +
                            " xe m" +
                            " zd m" +
                            " ze m" +
                            " copyspace m"
                        );
                        EndShape();
                        PrintIndented("vdepend quadratic");
                        PrintIndented("current_stype quad");

                        // xratio is the open-area percentage divided by 100, and xcoeffq is
                        // CalcXCoeffQ of that same fraction, so both lines follow from one input.
                        PrintIndented("xratio " + (Py.Str(baffle.PercentOpenArea.Value / 100)));
                        PrintIndented(
                            "xcoeffq " +
                            Py.Str(CalcXCoeffQ(baffle.PercentOpenArea.Value / 100))
                        );
                        PrintIndented("no_merge_zones 1");
                        EndObject();
                    } else
                    {
                        // Plate option
                        StartObject("plate", baffle.Name, "BAFFLE");
                        // The plate writes the same quad shape as the resistance but has no
                        // vdepend, xratio or xcoeffq lines, since this branch is taken only when
                        // no flow passes.
                        StartShape("body_shape", "shape_quad");
                        SetValues(baffle, "plane {" + Py.Str(baffleType) + "}");
                        PrintIndented(
                            "setunits" +
                            " xoff m" +
                            " ys m" +
                            " zoff m" +
                            " yd m" +
                            " ye m" +
                            " iradius m" +
                            " xs m" +
                            " yoff m" +
                            " xd m" +
                            " thickness m" +
                            " zs m" +
                            " xe m" +
                            " zd m" +
                            " ze m" +
                            " copyspace m"
                        );
                        EndShape();
                        PrintIndented("current_stype quad");
                        PrintIndented("no_merge_zones 1");
                        EndObject();
                    }
                }
                else
                {
                    // The rotation axis becomes an index from the first vector component equal to
                    // 1: x gives 0, y gives 1 and z gives 2. A vector with no component equal to 1
                    // keeps index 0.
                    var newAxis = GetVectorFromAxis(baffle.GetRotationAxis());
                    int axis = 0;
                    if (newAxis[0] == 1)
                    {
                        axis = 0;
                    }
                    else if (newAxis[1] == 1)
                    {
                        axis = 1;
                    }
                    else if (newAxis[2] == 1)
                    {
                        axis = 2;
                    }



                    // Six axis and plane pairs are handled, each with the rotation axis lying
                    // inside the baffle plane. The matching Sign_ method supplies the sign. For XZ
                    // about x, XY about y and YZ about z, 90 is added to the angle, so a 30 degree
                    // baffle in XZ turned about x is written with rotate_angle 120. Pairs whose
                    // axis is normal to the plane, such as x with YZ, set nothing.
                    bool createdAngle = false;
                    int sign = 0;
                    if (axis == 0 && baffle.Plane == BafflePlane.XY)
                    {
                        angle = baffle.Transform.Angle.Value;
                        sign = baffle.Sign_XY_X();
                        createdAngle = true;
                    }
                    else if (axis == 0 && baffle.Plane == BafflePlane.XZ)
                    {
                        angle = baffle.Transform.Angle.Value + 90;
                        sign = baffle.Sign_XZ_X();
                        createdAngle = true;
                    }
                    else if (axis == 1 && baffle.Plane == BafflePlane.YZ)
                    {
                        angle = baffle.Transform.Angle.Value;
                        sign = baffle.Sign_YZ_Y();
                        createdAngle = true;
                    }
                    else if (axis == 1 && baffle.Plane == BafflePlane.XY)
                    {
                        angle = baffle.Transform.Angle.Value + 90;
                        sign = baffle.Sign_XY_Y();
                        createdAngle = true;

                    }
                    else if (axis == 2 && baffle.Plane == BafflePlane.XZ)
                    {
                        angle = baffle.Transform.Angle.Value;
                        sign = baffle.Sign_XZ_Z();
                        createdAngle = true;
                    }
                    else if (axis == 2 && baffle.Plane == BafflePlane.YZ)
                    {
                        angle = baffle.Transform.Angle.Value + 90;
                        sign = baffle.Sign_YZ_Z();
                        createdAngle = true;
                    }

                    // Raised only for an axis and plane pair outside the six cases above, before any
                    // object of the baffle is written.
                    if (!createdAngle)
                    {
                        throw new System.InvalidOperationException("local variable 'sign' referenced before assignment");
                    }

                    // The same flow test as the flat path decides between a resistance and a plate
                    // here.
                    if (baffle.AllowFlow.Value == true && baffle.PercentOpenArea.Value > 0)
                    {
                        StartObject("resistance", baffle.Name, "BAFFLE");
                        StartShape("body_shape", "shape_incline");

                        // The first two returned points become point1 and point2. Each coordinate
                        // passes through HandleNumber before Py.Str formats it, separated by
                        // spaces.
                        var rotatedMinMaxPoints = baffle.GetRotatedBaffleMinMaxPoints();

                        var setValNoPoint = "setval point1 {";
                        setValNoPoint += Py.Str(HandleNumber(rotatedMinMaxPoints[0].First)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[0].Second)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[0].Third));

                        setValNoPoint += "} point2 {";
                        setValNoPoint += Py.Str(HandleNumber(rotatedMinMaxPoints[1].First)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[1].Second)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[1].Third));

                        // The axis index found above names the rotation axis of the incline shape.
                        setValNoPoint += "} axis {"
                            + Py.Str(axis) + "} ";
                        setValNoPoint += "rotate_sign {" + Py.Str(baffle.RotateSign) + "} ";


                        setValNoPoint += "rotate_sign {" + Py.Str(sign) + "} ";
                        // rotate_angle carries the plane-adjusted angle, which can be 90 more than
                        // the baffle's own angle.
                        setValNoPoint += "rotate_angle {" + Py.Str(angle) + "}";

                        PrintIndented(setValNoPoint);

                        PrintIndented(
                            "setunits" +
                            " xoff m" +
                            " ys m" +
                            " zoff m" +
                            " yd m" +
                            " ye m" +
                            " iradius m" +
                            " xs m" +
                            " yoff m" +
                            " xd m" +
                            " thickness m" +
                            " zs m" +
                            " xe m" +
                            " zd m" +
                            " ze m" +
                            " copyspace m");
                        EndShape();

                        // These resistance lines are printed between EndShape and EndObject, as in
                        // the flat path, but name the incline shape type.
                        PrintIndented("vdepend quadratic");
                        PrintIndented("current_stype incline");

                        PrintIndented("xratio " + Py.Str(baffle.PercentOpenArea.Value / 100));
                        PrintIndented(
                            "xcoeffq " +
                            Py.Str(CalcXCoeffQ(baffle.PercentOpenArea.Value / 100))
                        );
                        PrintIndented("no_merge_zones 1");
                        EndObject();
                    }
                    else
                    {
                        // Plate option
                        StartObject("plate", baffle.Name, "BAFFLE");
                        // Builds the same incline geometry as the resistance branch above, reading
                        // the rotated points again for this baffle.
                        StartShape("body_shape", "shape_incline");

                        var rotatedMinMaxPoints = baffle.GetRotatedBaffleMinMaxPoints();

                        var setValNoPoint = "setval point1 {";
                        setValNoPoint += 
                            Py.Str(HandleNumber(rotatedMinMaxPoints[0].First)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[0].Second)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[0].Third));

                        setValNoPoint += "} point2 {";
                        setValNoPoint += 
                            Py.Str(HandleNumber(rotatedMinMaxPoints[1].First)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[1].Second)) + " "
                            + Py.Str(HandleNumber(rotatedMinMaxPoints[1].Third));

                        setValNoPoint += "} axis {"
                            + Py.Str(axis) + "} ";
                        setValNoPoint += "rotate_sign {" + Py.Str(baffle.RotateSign) + "} ";


                        // The plate branch writes the adjusted angle as rotate_angle, like the
                        // resistance branch.
                        setValNoPoint += "rotate_sign {" + Py.Str(sign) + "} ";
                        setValNoPoint += "rotate_angle {" + Py.Str(angle) + "}";

                        PrintIndented(setValNoPoint);

                        PrintIndented(
                            "setunits" +
                            " xoff m" +
                            " ys m" +
                            " zoff m" +
                            " yd m" +
                            " ye m" +
                            " iradius m" +
                            " xs m" +
                            " yoff m" +
                            " xd m" +
                            " thickness m" +
                            " zs m" +
                            " xe m" +
                            " zd m" +
                            " ze m" +
                            " copyspace m"
                        );

                        EndShape();
                        PrintIndented("current_stype quad");
                        PrintIndented("no_merge_zones 1");
                        EndObject();
                    }
                }
            }
        }

        /// <summary>
        /// Exports every duct directly under the root through ExportDuct. It then exports each
        /// geometry child whose Type string is exactly "NewDuct", cast to NewDuct. Both are named
        /// by GetExportName and passed a parent value of 0. ExportDuct skips any duct whose
        /// geometry is inactive, so no check is needed here.
        /// </summary>
        private void Ducts(ICommContext context)
        {
            var ducts = m_doc.GetActiveChildrenUnderRoot<NewDuct>(context);

            foreach (var duct in ducts)
            {
                var ductName = duct.GetExportName(context);
                ExportDuct(duct, ductName, 0, context);

                foreach (var child in duct.GetAllGeometryChildren(context))
                {

                    // The string test keeps children of other types away from the cast below.
                    if (child.Type == "NewDuct")
                    {
                        var childDuct = (NewDuct)child;
                        var childDuctName = childDuct.GetExportName(context);
                        ExportDuct(childDuct, childDuctName, 0, context);
                    }
                }
            }
        }

        /// <summary>
        /// Writes three kinds of block in a fixed order: rectangular blocks, then cylindrical
        /// blocks, then polygon blocks. Rectangular and cylindrical blocks with inactive geometry
        /// are skipped here; polygon blocks rely on ExportPoly's own check. Every block is written
        /// as hollow with creation_order 0.
        /// </summary>
        private void Blocks(ICommContext context)
        {
            var blocks = m_doc.GetActiveChildrenUnderRoot<RectangularBlock>(context);

            foreach (var block in blocks)
            {
                if (!block.IsGeometryActive)
                {
                    continue;
                }

                // Rectangular blocks that CommFactory reports as of type "PDU" produce no block
                // object here.
                if (CommFactory.IsOfType(block.GetType(), "PDU"))
                {
                    continue;
                }

                StartObject("block", block.Name, "BLOCK");
                PrintIndented("block_type hollow");
                StartShape("body_shape", "shape_hexa");

                // volume_flag 0 is added to the values SetValues reads from the block. The hexa
                // fields are then declared in feet, unlike the metre units used for baffles and
                // diffusers.
                SetValues(block, "volume_flag {0}");

                PrintIndented(
                    "setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                EndShape();
                PrintIndented("creation_order 0");
                EndObject();
            }

            var cylinders = m_doc.GetActiveChildrenUnderRoot<CylindricalBlock>(context);

            foreach (var block in cylinders)
            {
                if (!block.IsGeometryActive)
                {
                    continue;
                }

                // A plenum cylinder is not written as a cylinder. It goes out as a hexa shape
                // filled by SetValues, like a rectangular block, and the loop moves on to the next
                // block.
                if (block.BlockType == BlockTypes.Plenum)
                {
                    StartObject("block", block.Name, "BLOCK");
                    PrintIndented("block_type hollow");
                    PrintIndented("current_stype Hexa");
                    StartShape("body_shape", "shape_hexa");
                    SetValues(block, "volume_flag {0}");

                    PrintIndented(
                        "setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                    EndShape();
                    PrintIndented("creation_order 0");
                    EndObject();
                    continue;
                }

                StartObject("block", block.Name, "BLOCK");
                PrintIndented("block_type hollow");
                PrintIndented("current_stype cyl");

                StartShape("body_shape", "shape_cyl");
                // The translation is taken as the cylinder's mid-height point, so the first centre
                // is moved back half the height along the axis vector. For example, translation
                // (0, 0, 5), height 2 and axis vector (0, 0, 1) give center (0, 0, 4).
                var axisVector = GetVectorFromAxis(block.CylinderAxis);
                var center = new[]
                {
                    block.Transform.Translation.X.Value - .5 * block.CylinderHeight.Value * axisVector[0],
                    block.Transform.Translation.Y.Value - .5 * block.CylinderHeight.Value * axisVector[1],
                    block.Transform.Translation.Z.Value - .5 * block.CylinderHeight.Value * axisVector[2],
                };

                // The plane index written for the cylinder comes from its axis vector through
                // GetPlaneFromNormalVector.
                var plane = GetPlaneFromNormalVector(axisVector);

                // center2 lies a full height along the axis from center, so the example above
                // gives (0, 0, 6). radius and radius2 are the same value, and both inner radii and
                // both angles are written as 0.
                PrintIndented("setval center {"
                    + Py.Str(center[0]) + " "
                    + Py.Str(center[1]) + " "
                    + Py.Str(center[2])
                    + "} center2 {"
                    + Py.Str(center[0] + block.CylinderHeight.Value * axisVector[0]) + " "
                    + Py.Str(center[1] + block.CylinderHeight.Value * axisVector[1]) + " "
                    + Py.Str(center[2] + block.CylinderHeight.Value * axisVector[2])
                    + "} volume_flag {0} changes {0} plane {" + Py.Str(plane) + "}"
                    + " radius {" + Py.Str(block.CylinderRadius.Value) + "}"
                    + " iradius {0}"
                    + " radius2 {" + Py.Str(block.CylinderRadius.Value) + "}"
                    + "  iradius2 {0}"
                    + " height {" + Py.Str(block.CylinderHeight.Value) + "}"
                    + " start_angle {0}"
                    + " end_angle {0}"
                    + " coord_system {}"
                    + " offset {0 0 0}");

                // Radius, height and both centres and radii are given in feet here, and the
                // remaining fields in metres.
                PrintIndented(
                    "setunits radius ft height ft radius2 ft iradius2 m xoff m yc ft zoff m xc2 ft yc2 ft zc2 ft iradius ft xc ft yoff m zc ft");
                EndShape();
                PrintIndented("creation_order 0");
                EndObject();
            }

            // Polygon blocks that CommFactory reports as of type "SupplementalCooler" are skipped;
            // every other one goes to ExportPoly.
            var polyBlocks = m_doc.GetActiveChildrenUnderRoot<CoolSimPolygonBlock>(context);
            foreach (var block in polyBlocks)
            {
                if (CommFactory.IsOfType(block.GetType(), "SupplementalCooler"))
                {
                    continue;
                }

                ExportPoly(block);
            }
        }
        
        
        /// <summary>
        /// Writes one resistance per entry of the duct's GetExportData, with no AllowFlow or
        /// open-area test, so no plates come from here. Entries use the same plane index and the
        /// same split on an angle of exactly zero as Baffles. In the incline case, rotate_sign
        /// comes from the angle's quadrant rather than from the Sign_ methods.
        /// </summary>
        private void ExportDuctIntersectingData(NewDuct duct, ICommContext context)
        {
            var ductIntersectingData = duct.GetExportData(context);

            foreach (var baffle in ductIntersectingData)
            {

                int baffleType = -1;
                if (baffle.Plane == BafflePlane.YZ)
                {
                    baffleType = 0;
                }
                else if (baffle.Plane == BafflePlane.XZ)
                {
                    baffleType = 1;
                }
                else if (baffle.Plane == BafflePlane.XY)
                {
                    baffleType = 2;
                }


                // The flat form uses the plane index computed above and the same metre units as
                // the flat baffles.
                if (baffle.Transform.Angle.Value == 0)
                {
                    StartObject("resistance", baffle.Name, "BAFFLE");
                    StartShape("body_shape", "shape_quad");

                    SetValues(baffle, "plane {" + Py.Str(baffleType) + "}");

                    PrintIndented(
                        "setunits" +
                        " xoff m" +
                        " ys m" +
                        " zoff m" +
                        " yd m" +
                        " ye m" +
                        " iradius m" +
                        " xs m" +
                        " yoff m" +
                        " xd m" +
                        " thickness m" +
                        " zs m" +
                        " xe m" +
                        " zd m" +
                        " ze m" +
                        " copyspace m"
                    );
                    EndShape();
                    PrintIndented("vdepend quadratic");
                    PrintIndented("current_stype incline");

                    PrintIndented("xratio " + (Py.Str(baffle.PercentOpenArea.Value / 100)));
                    PrintIndented(
                        "xcoeffq " +
                        Py.Str(CalcXCoeffQ((baffle.PercentOpenArea.Value / 100)))
                    );
                    PrintIndented("no_merge_zones 1");
                    EndObject();
                }
                else
                {
                    int _baffleType = -1;
                    if (baffle.Plane == BafflePlane.YZ)
                    {
                        _baffleType = 0;
                    }
                    else if (baffle.Plane == BafflePlane.XZ)
                    {
                        _baffleType = 1;
                    }
                    else if (baffle.Plane == BafflePlane.XY)
                    {
                        _baffleType = 2;
                    }

                    var newAxis = GetVectorFromAxis(baffle.GetRotationAxis());
                    int axis = 0;
                    if (newAxis[0] == 1)
                    {
                        axis = 0;
                    }
                    else if (newAxis[1] == 1)
                    {
                        axis = 1;
                    }
                    else if (newAxis[2] == 1)
                    {
                        axis = 2;
                    }


                    bool isAngle = false;

                    double angle = 0;
                    // The same six axis and plane pairs as in Baffles set the angle, again adding
                    // 90 for XZ about x, XY about y and YZ about z.
                    if (axis == 0 && baffle.Plane == BafflePlane.XY)
                    {
                        angle = baffle.Transform.Angle.Value;
                        isAngle = true;
                    }
                    else if (axis == 0 && baffle.Plane == BafflePlane.XZ)
                    {
                        angle = baffle.Transform.Angle.Value + 90;
                        isAngle = true;
                    }
                    else if (axis == 1 && baffle.Plane == BafflePlane.YZ)
                    {
                        angle = baffle.Transform.Angle.Value;
                        isAngle = true;
                    }
                    else if (axis == 1 && baffle.Plane == BafflePlane.XY)
                    {
                        angle = baffle.Transform.Angle.Value + 90;
                        isAngle = true;
                    }
                    else if (axis == 2 && baffle.Plane == BafflePlane.XZ)
                    {
                        angle = baffle.Transform.Angle.Value;
                        isAngle = true;
                    }
                    else if (axis == 2 && baffle.Plane == BafflePlane.YZ)
                    {
                        angle = baffle.Transform.Angle.Value + 90;
                        isAngle = true;
                    }


                    // An axis normal to the baffle plane, such as z with XY, leaves isAngle false
                    // and throws before this entry's object is started. Entries already written
                    // stay in the output.
                    if (!isAngle)
                    {
                        throw new System.InvalidOperationException("local variable 'angle' referenced before assignment");
                    }

                    // rotate_sign is 1 when the adjusted angle lies in [0, 90) or [180, 270), and
                    // -1 otherwise. For example, 30 and 200 give 1, while 120, 300, 360 and any
                    // negative angle give -1.
                    int sign = (angle >= 0 && angle < 90) || (angle >= 180 && angle < 270) ? 1 : -1;


                    StartObject("resistance", baffle.Name, "BAFFLE");
                    StartShape("body_shape", "shape_incline");


                    // The first two rotated points become point1 and point2, each coordinate
                    // formatted through HandleNumber as in Baffles.
                    var rotatedMinMaxPoints = baffle.GetRotatedBaffleMinMaxPoints();



                    var setValNoPoint = "setval point1 {";
                    setValNoPoint += Py.Str(HandleNumber(rotatedMinMaxPoints[0].First)) + " "
                        + Py.Str(HandleNumber(rotatedMinMaxPoints[0].Second)) + " "
                        + Py.Str(HandleNumber(rotatedMinMaxPoints[0].Third));

                    setValNoPoint += "} point2 {";
                    setValNoPoint += Py.Str(HandleNumber(rotatedMinMaxPoints[1].First)) + " "
                        + Py.Str(HandleNumber(rotatedMinMaxPoints[1].Second)) + " "
                        + Py.Str(HandleNumber(rotatedMinMaxPoints[1].Third));

                    setValNoPoint +=
                        "} axis {"
                        + Py.Str(axis) + "} ";

                    setValNoPoint += "rotate_sign {" + Py.Str(baffle.RotateSign) + "} ";

                    setValNoPoint += "rotate_sign {" + Py.Str(sign) + "} ";
                    setValNoPoint += "rotate_angle {" + Py.Str(angle) + "}";

                    PrintIndented(setValNoPoint);
                    PrintIndented(
                        "setunits" +
                        " xoff m" +
                        " ys m" +
                        " zoff m" +
                        " yd m" +
                        " ye m" +
                        " iradius m" +
                        " xs m" +
                        " yoff m" +
                        " xd m" +
                        " thickness m" +
                        " zs m" +
                        " xe m" +
                        " zd m" +
                        " ze m" +
                        " copyspace m");
                    EndShape();

                    // These lines are printed between EndShape and EndObject, matching the
                    // resistance form in Baffles.
                    PrintIndented("vdepend quadratic");
                    PrintIndented("current_stype incline");
                    PrintIndented("xratio " + (Py.Str(baffle.PercentOpenArea.Value / 100)));
                    PrintIndented(
                        "xcoeffq " +
                        Py.Str(CalcXCoeffQ((baffle.PercentOpenArea.Value / 100)))
                    );
                    PrintIndented("no_merge_zones 1");
                    EndObject();
                }
            }
        }

        /// <summary>
        /// Writes the duct as a fluid block in the newDuct group with hexa values in feet. It then
        /// writes one quad resistance per active diffuser, then the duct's intersecting entries. A
        /// duct with inactive geometry returns at once, so its diffusers and intersecting entries
        /// are skipped too.
        /// </summary>
        private void ExportDuct(NewDuct duct, string name, int parent, ICommContext context)
        {
            if (!duct.IsGeometryActive)
            {
                return;
            }


            StartObject("block", name, "");
            PrintIndented("groups newDuct");
            PrintIndented("block_type fluid");
            StartShape("body_shape", "shape_hexa");
            SetValues(duct, "volume_flag {0}");
            PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
            EndShape();
            EndObject();

            var diffusers = duct.Diffusers;

            // A null Diffusers collection only skips the diffuser objects; intersecting data is
            // still written.
            if (diffusers != null)
            {
                foreach (Diffuser diffuser in diffusers)
                {
                    if (!diffuser.IsGeometryActive)
                    {
                        continue;
                    }

                    var diffuserName = diffuser.GetExportName(context);

                    // Diffuser resistances are tagged "newDuct" rather than "BAFFLE". Unlike
                    // baffle resistances, they carry no vdepend, xratio or xcoeffq lines.
                    StartObject("resistance", diffuserName, "newDuct");
                    StartShape("body_shape", "shape_quad");

                    var diffuserPlane = diffuser.Plane;

                    // Diffuser planes map to the same indices as baffle planes: YZ gives 0, XZ
                    // gives 1 and XY gives 2. An unmatched plane falls back to 0 rather than -1.
                    int index = 0;
                    if (diffuserPlane == DiffuserPlane.XY)
                    {
                        index = 2;
                    }
                    else if (diffuserPlane == DiffuserPlane.XZ)
                    {
                        index = 1;
                    }
                    else if (diffuserPlane == DiffuserPlane.YZ)
                    {
                        index = 0;
                    }

                    SetValues(diffuser, "plane {" + Py.Str(index) + "}");
                    PrintIndented(
                        "setunits" +
                        " xoff m" +
                        " ys m" +
                        " zoff m" +
                        " yd m" +
                        " ye m" +
                        " iradius m" +
                        " xs m" +
                        " yoff m" +
                        " xd m" +
                        " thickness m" +
                        " zs m" +
                        " xe m" +
                        " zd m" +
                        " ze m" +
                        " copyspace m"
                    );
                    EndShape();
                    EndObject();

                }
            }

            ExportDuctIntersectingData(duct, context);
        }

        /// <summary>
        /// Writes an active polygon block as a hollow extruded polygon. One setval line holds
        /// nverts, the extrusion plane index, the extrusion length as height and one vert entry per
        /// normalized vertex.
        /// </summary>
        private void ExportPoly(CoolSimPolygonBlock block)
        {
            if (!block.IsGeometryActive)
            {
                return;
            }


            StartObject("block", block.Name, "BLOCK");
            PrintIndented("block_type hollow");
            PrintIndented("current_stype polygon");
            StartShape("body_shape", "shape_polygon");

            // The vertices are 2D offsets applied to the block translation. Their count is printed
            // once on its own and again inside the main setval line.
            var polyVertices = block.NormalizedVertices;
            int count = polyVertices.Count;
            PrintIndented("setval nverts " + Py.Str(count));
            var axis = block.ExtrusionAxis;


            // Extrusion along X gives plane 0 and along Z gives 2. Any other direction, Y
            // included, keeps 1.
            int axisToInt = 1;

            if (axis == AxisDirection.X)
            {
                axisToInt = 0;
            }
            else if (axis == AxisDirection.Z)
            {
                axisToInt = 2;
            }

            string setVals = "setval volume_flag {0} split_flag {0} changes {0} nverts {" + Py.Str(count) + "} plane {" + Py.Str(axisToInt) + "} height {" + Py.Str(block.ExtrusionLength.Value) + "} coord_system {} offset {0 0 0} ";

            // Vertex keys are numbered from 1: vert1, vert2 and so on.
            var index = 1;
            foreach (PairComm nVert in polyVertices)
            {

                // Each vertex sits half the extrusion length back from the translation along the
                // extrusion axis, and the 2D offset fills the other two coordinates. With
                // translation (1, 2, 3), length 4 and vertex (0.5, 0.25) extruded along Z, the
                // vertex becomes (0.5, 2.25, 1). Along X, the vertex Y offset adds to y and the X
                // offset is subtracted from z.
                if (axis == AxisDirection.X)
                {
                    setVals += "vert" + Py.Str(index)
                        + " {"
                        + Py.Str(block.Transform.Translation.X.Value - .5 * block.ExtrusionLength.Value) + " "
                        + Py.Str(block.Transform.Translation.Y.Value + nVert.Y.Value) + " "
                        + Py.Str(block.Transform.Translation.Z.Value - nVert.X.Value)
                        + "} ";
                }
                else if (axis == AxisDirection.Z)
                {
                    setVals += "vert" + Py.Str(index)
                        + " {"
                        + Py.Str(block.Transform.Translation.X.Value - nVert.X.Value) + " "
                        + Py.Str(block.Transform.Translation.Y.Value + nVert.Y.Value) + " "
                        + Py.Str(block.Transform.Translation.Z.Value - .5 * block.ExtrusionLength.Value)
                        + "} ";
                }
                else
                {
                    // For Y and any other direction, the vertex Y offset adds to x and the negated
                    // X offset goes to z.
                    setVals += "vert" + Py.Str(index)
                        + " {"
                        + Py.Str(block.Transform.Translation.X.Value + nVert.Y.Value) + " "
                        + Py.Str(block.Transform.Translation.Y.Value - .5 * block.ExtrusionLength.Value) + " "
                        + Py.Str(block.Transform.Translation.Z.Value + -1 * nVert.X.Value)
                        + "} ";
                }

                index++;
            }

            // All vertices go out in this one setval line before EndShape closes the polygon
            // shape.
            PrintIndented(setVals);
            EndShape();
            PrintIndented("creation_order 0");
            EndObject();
        }
    }
}
