/*
 * Writes the outer-boundary part of a generated model as text, using one of six fixed layouts for
 * a box whose faces become either fans or plain openings. Each layout method writes five object
 * blocks through PrintIndented, in an order fixed per method. Corners are built by joining the
 * shared string fields m_origin, m_breadth, m_height and m_length in first, second, third
 * coordinate order. Fan blocks also read m_temperature, one of the two flow-rate strings, and the
 * direction values that SetAngle returns for m_flowAngle + 90. No method here assigns a field, so
 * every field must already hold its value before a layout method is called.
 */
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        /// <summary>
        /// Every corner below uses this value on the low side of whichever axis it fills, so each
        /// face runs from m_origin up to m_breadth, m_height or m_length. All four corner values are
        /// strings spliced into the output as they are. C# turns a null into an empty string during
        /// concatenation, so a null field leaves an empty slot inside the braces instead of
        /// throwing.
        /// </summary>
        private string m_origin;
        /// <summary>
        /// Upper end of the first coordinate in every corner. Walls on plane {0} sit at either
        /// m_origin or this value, so m_breadth also places the far first-coordinate wall.
        /// </summary>
        private string m_breadth;
        /// <summary>
        /// Upper end of the second coordinate. Every layout ends with outlet_External_Top, whose
        /// corners both carry this value in the second slot, which makes that face the plane {1}
        /// roof of the box.
        /// </summary>
        private string m_height;
        /// <summary>
        /// Upper end of the third coordinate. The plane {2} face at this value is a fan in
        /// ExternalSecondQuadrant and ExternalAt90, and an opening in the other four layouts.
        /// </summary>
        private string m_length;
        /// <summary>
        /// Printed after inlet_temp in fan blocks only; opening blocks never read it. It is joined
        /// in as it is, like the corner fields, so a null leaves a bare inlet_temp keyword followed
        /// by a space.
        /// </summary>
        private string m_temperature;
        /// <summary>
        /// Volume flow printed for any fan whose face is plane {2}, a face where the third
        /// coordinate is constant at m_origin or m_length.
        /// </summary>
        private string m_flowrateXYplane;
        /// <summary>
        /// Volume flow printed for any fan on a plane {0} wall, where the first coordinate is
        /// constant. ExternalAt0 and ExternalAt180 use only this value, ExternalAt90 and
        /// ExternalAt270 use only the XY value, and each quadrant layout uses both.
        /// </summary>
        private string m_flowrateZYplane;
        /// <summary>
        /// Only read as m_flowAngle + 90 for the second argument of SetAngle. For m_flowAngle = 30,
        /// every fan is given 120.
        /// </summary>
        private double m_flowAngle;
        /// <summary>
        /// Places two fans on the far walls: the first-coordinate wall at m_breadth and the
        /// third-coordinate face at m_length. The two walls at m_origin and the roof become
        /// openings. Blocks are written as outlet_ExternalIO_1, outlet_ExternalIO_2,
        /// inlet_ExternalIO_0, inlet_ExternalIO_1 and then outlet_External_Top.
        /// </summary>
        private void ExternalSecondQuadrant()
        {
            // Opening blocks carry no flow, temperature or direction lines. After the shape they
            // print only four fixed settings: current_stype quad, creation_order 0, current_genus
            // free and move_sections_together 1.
            PrintIndented("object opening \"outlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            // The shape section, closed by end shape, describes one rectangle given by two
            // opposite corners, with the first, second and third coordinates in that order inside
            // each pair of braces.
            PrintIndented("    shape body_shape shape_quad");
            // The plane index names the coordinate that both corners share. Here the third value
            // is m_origin in both points, hence plane {2}. Keep point1 and point2 equal in that
            // coordinate when editing.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  plane {2} ");
            // The second setval repeats the same two corners with volume_flag {0} in place of the
            // plane index. When a face is moved, both lines need the same edit, or the block
            // describes two different rectangles.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            // A line holding a single space follows each block in this file and separates it from
            // the next.
            PrintIndented(" ");
            //=================================================
            PrintIndented("object opening \"outlet_ExternalIO_2\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With the values 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {0 8 20}. That is
            // the low first-coordinate wall, across from the fan inlet_ExternalIO_0.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=================================================
            PrintIndented("object fan \"inlet_ExternalIO_0\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Example: with m_origin "0", m_breadth "10", m_height "8" and m_length "20", this prints
            // point1 {10 0 0} point2 {10 8 20}, the whole wall at the upper end of the first
            // coordinate.
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            // Only fan blocks print this setunits line, which gives each listed shape parameter
            // the unit ft. Opening blocks leave it out.
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            // This fan sits on a plane {0} wall, so it takes the ZY flow value. inlet_ExternalIO_1
            // below sits on plane {2} and takes the XY value.
            PrintIndented("    vol_flow " + m_flowrateZYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            // In the quadrant layouts the first argument matches the fan's plane index, here 0.
            // The angle is m_flowAngle + 90 for every fan.
            var (xvec1, zvec1, yvec1, xangle1, zangle1, yangle1) = SetAngle(0, m_flowAngle + 90);
            // The tuple is deconstructed by position in x, z, y order and printed in the same
            // order. Renaming or reordering the deconstructed names changes which value follows
            // which keyword.
            PrintIndented("    dir_spec given");
            PrintIndented("    xvec " + xvec1);
            PrintIndented("    zvec " + zvec1);
            PrintIndented("    yvec " + yvec1);
            PrintIndented("    xangle " + xangle1);
            PrintIndented("    zangle " + zangle1);
            PrintIndented("    yangle " + yangle1);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //=================================================
            PrintIndented("object fan \"inlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With the values 0, 10, 8 and 20 this prints point1 {0 0 20} point2 {10 8 20}, the
            // face at the far end of the third coordinate.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            PrintIndented("    vol_flow " + m_flowrateXYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            // New names with the suffix 2 are needed because the first fan's deconstructed locals
            // are still in scope in this method.
            var (xvec2, zvec2, yvec2, xangle2, zangle2, yangle2) = SetAngle(2, m_flowAngle + 90);
            PrintIndented("    dir_spec given");
            PrintIndented("    xvec " + xvec2);
            PrintIndented("    zvec " + zvec2);
            PrintIndented("    yvec " + yvec2);
            PrintIndented("    xangle " + xangle2);
            PrintIndented("    zangle " + zangle2);
            PrintIndented("    yangle " + yangle2);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //=================================================
            PrintIndented("object opening \"outlet_External_Top\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Roof face: both corners have m_height in the second slot, hence plane {1}. With 0,
            // 10, 8 and 20 this prints point1 {0 8 0} point2 {10 8 20}. Every layout ends with
            // this same block.
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {1} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================================
        }
        /// <summary>
        /// Mirrors ExternalSecondQuadrant along the third coordinate. The fans sit on the low
        /// third-coordinate face at m_origin and on the high first-coordinate wall at m_breadth.
        /// The low first-coordinate wall, the face at m_length and the roof are openings. The five
        /// block names match the second-quadrant layout, but the faces they stand for differ.
        /// </summary>
        private void ExternalThirdQuadrant()
        {
            PrintIndented("object opening \"outlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {0 8 20}. Here
            // outlet_ExternalIO_1 is the low first-coordinate wall; in ExternalSecondQuadrant the
            // same name is the low third-coordinate face.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //====================================================
            PrintIndented("object opening \"outlet_ExternalIO_2\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Opening on the face at m_length, the face that the second-quadrant layout uses for
            // the fan inlet_ExternalIO_1.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=====================================================
            PrintIndented("object fan \"inlet_ExternalIO_0\"");
            PrintIndented("    groups openings");
            PrintIndented("    shape body_shape shape_quad");
            // Fan on the low third-coordinate face: both corners share m_origin in the third slot,
            // hence plane {2}. As a plane {2} fan it prints m_flowrateXYplane.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  plane {2} ");
            // The results are kept in locals and printed only after dir_spec given, so the call's
            // place between the two setval lines does not move the vector lines in the output.
            var (xvec1, zvec1, yvec1, xangle1, zangle1, yangle1) = SetAngle(2, m_flowAngle + 90);
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            PrintIndented("    vol_flow " + m_flowrateXYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            PrintIndented("    dir_spec given");
            PrintIndented("    xvec " + xvec1);
            PrintIndented("    zvec " + zvec1);
            PrintIndented("    yvec " + yvec1);
            PrintIndented("    xangle " + xangle1);
            PrintIndented("    zangle " + zangle1);
            PrintIndented("    yangle " + yangle1);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //======================================================
            PrintIndented("object fan \"inlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {10 0 0} point2 {10 8 20}. The face is plane
            // {0}, so the next call uses index 0 and the block prints m_flowrateZYplane.
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {0} ");
            var (xvec2, zvec2, yvec2, xangle2, zangle2, yangle2) = SetAngle(0, m_flowAngle + 90);
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            PrintIndented("    vol_flow " + m_flowrateZYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            PrintIndented("    dir_spec given");
            PrintIndented("    xvec " + xvec2);
            PrintIndented("    zvec " + zvec2);
            PrintIndented("    yvec " + yvec2);
            PrintIndented("    xangle " + xangle2);
            PrintIndented("    zangle " + zangle2);
            PrintIndented("    yangle " + yangle2);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //======================================================
            PrintIndented("object opening \"outlet_External_Top\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // The same roof opening as in every layout, written last here as well.
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {1} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=======================================================
        }

        /// <summary>
        /// Single-fan layout. The only fan is on the low first-coordinate wall at m_origin. The
        /// wall at m_breadth, both third-coordinate faces and the roof are openings. The fan block
        /// is written first, followed by outlet_ExternalIO_1, outlet_ExternalIO_2,
        /// outlet_ExternalIO_3 and the roof.
        /// </summary>
        private void ExternalAt0()
        {

            PrintIndented("object fan \"inlet_ExternalIO_0\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // The corners differ only in the second and third coordinates. The first coordinate is
            // m_origin in both, hence plane {0}.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            // This plane {0} fan takes the ZY flow value. With m_flowAngle = 0, the SetAngle call
            // below receives 90.
            PrintIndented("    vol_flow " + m_flowrateZYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            PrintIndented("    dir_spec given");
            // Index 0 matches this fan's plane {0} wall.
            var (xvec1, zvec1, yvec1, xangle1, zangle1, yangle1) = SetAngle(0, m_flowAngle + 90);
            PrintIndented("    xvec " + xvec1);
            PrintIndented("    zvec " + zvec1);
            PrintIndented("    yvec " + yvec1);
            PrintIndented("    xangle " + xangle1);
            PrintIndented("    zangle " + zangle1);
            PrintIndented("    yangle " + yangle1);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //=================================================
            PrintIndented("object opening \"outlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {10 0 0} point2 {10 8 20}, the wall facing
            // the fan across the first coordinate.
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //======================
            PrintIndented("object opening \"outlet_ExternalIO_2\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With the same values this prints point1 {0 0 20} point2 {10 8 20}, the far
            // third-coordinate face.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=======================
            PrintIndented("object opening \"outlet_ExternalIO_3\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With the same values this prints point1 {0 0 0} point2 {10 8 0}, the near
            // third-coordinate face. With the two openings above, every side face other than the
            // fan's is an opening.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=======================
            PrintIndented("object opening \"outlet_External_Top\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Roof opening, identical to the last block of every other layout.
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {1} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=======================
        }

        /// <summary>
        /// Single fan on the first-coordinate-high wall, opposite the fan in ExternalAt0. The wall
        /// at m_origin becomes an opening.
        /// </summary>
        private void ExternalAt180()
        {
            // With 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {0 8 20}, the same wall that
            // ExternalAt0 uses for its fan.
            PrintIndented("object opening \"outlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================
            PrintIndented("object fan  \"inlet_ExternalIO_0\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            // The fan is on a plane {0} wall, so it prints the ZY flow value, and the SetAngle
            // index below is 0 to match.
            PrintIndented("    vol_flow " + m_flowrateZYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            PrintIndented("    dir_spec given");
            var (xvec1, zvec1, yvec1, xangle1, zangle1, yangle1) = SetAngle(0, m_flowAngle + 90);
            PrintIndented("    xvec " + xvec1);
            PrintIndented("    zvec " + zvec1);
            PrintIndented("    yvec " + yvec1);
            PrintIndented("    xangle " + xangle1);
            PrintIndented("    zangle " + zangle1);
            PrintIndented("    yangle " + yangle1);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================
            PrintIndented("object opening \"outlet_ExternalIO_2\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Face at m_length. This block and the next one are identical to outlet_ExternalIO_2
            // and outlet_ExternalIO_3 in ExternalAt0.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================
            PrintIndented("object opening \"outlet_ExternalIO_3\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {10 8 0}, the near
            // third-coordinate face.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================
            PrintIndented("object opening \"outlet_External_Top\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Roof opening, the fifth and last block of this layout.
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {1} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================
        }

        /// <summary>
        /// Single fan on the face at m_length. Both first-coordinate walls, the face at m_origin on
        /// the third axis and the roof are openings. Output order is outlet_ExternalIO_3,
        /// outlet_ExternalIO_2, the fan, outlet_ExternalIO_1 and the roof. Some opening names label
        /// different faces than the same names do in ExternalAt0.
        /// </summary>
        private void ExternalAt90()
        {
            PrintIndented("object opening \"outlet_ExternalIO_3\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {10 8 0}, the face across
            // from the fan.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=======================
            PrintIndented("object opening \"outlet_ExternalIO_2\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With the same values this prints point1 {10 0 0} point2 {10 8 20}, the high
            // first-coordinate wall. In ExternalAt0 the name outlet_ExternalIO_2 marks a
            // third-coordinate face instead.
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=========================================
            PrintIndented("object fan  \"inlet_ExternalIO_0\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Fan face: the third coordinate is m_length in both corners, hence plane {2}, and the
            // block prints the XY flow value.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            PrintIndented("    vol_flow " + m_flowrateXYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            PrintIndented("    dir_spec given");
            var (xvec1, zvec1, yvec1, xangle1, zangle1, yangle1) = SetAngle(0, m_flowAngle + 90);
            PrintIndented("    xvec " + xvec1);
            PrintIndented("    zvec " + zvec1);
            PrintIndented("    yvec " + yvec1);
            PrintIndented("    xangle " + xangle1);
            PrintIndented("    zangle " + zangle1);
            PrintIndented("    yangle " + yangle1);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //================================================
            PrintIndented("object opening \"outlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {0 8 20}, the low
            // first-coordinate wall.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //======================================================
            PrintIndented("object opening \"outlet_External_Top\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Roof opening, as in every layout.
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {1} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==================================================
        }
        /// <summary>
        /// Single fan on the face at m_origin on the third axis, across from the fan of
        /// ExternalAt90. The two first-coordinate walls, the face at m_length and the roof are
        /// openings. The three side openings are written first, then the fan, then the roof.
        /// </summary>
        private void ExternalAt270()
        {
            PrintIndented("object opening \"outlet_ExternalIO_3\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With 0, 10, 8 and 20 this prints point1 {0 0 0} point2 {0 8 20}. In ExternalAt90 the
            // name outlet_ExternalIO_3 is the low third-coordinate face; here that face is the
            // fan.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_origin + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //=========================================
            PrintIndented("object opening \"outlet_ExternalIO_2\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // With the same values this prints point1 {10 0 0} point2 {10 8 20}, the same face and
            // name as outlet_ExternalIO_2 in ExternalAt90.
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {0} ");
            PrintIndented("        setval point1 {" + m_breadth + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //==========================================
            PrintIndented("object opening  \"outlet_ExternalIO_1\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Face at m_length, directly across from the fan. With the example values this prints
            // point1 {0 0 20} point2 {10 8 20}.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_length + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //========================================
            PrintIndented("object fan \"inlet_ExternalIO_0\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Fan face: both corners have m_origin in the third slot, hence plane {2}. The block
            // prints m_flowrateXYplane and calls SetAngle with index 2.
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  plane {2} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_origin + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_origin + "}  volume_flag {0} ");
            PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
            PrintIndented("    end shape");
            PrintIndented("    flowtype volume");
            PrintIndented("    vol_flow " + m_flowrateXYplane);
            PrintIndented("    inlet_temp " + m_temperature);
            PrintIndented("    dir_spec given");
            // With m_flowAngle = 270 the second argument is 360. Nothing in this file reduces the
            // sum modulo 360.
            var (xvec1, zvec1, yvec1, xangle1, zangle1, yangle1) = SetAngle(2, m_flowAngle + 90);
            PrintIndented("    xvec " + xvec1);
            PrintIndented("    zvec " + zvec1);
            PrintIndented("    yvec " + yvec1);
            PrintIndented("    xangle " + xangle1);
            PrintIndented("    zangle " + zangle1);
            PrintIndented("    yangle " + yangle1);
            PrintIndented("    curvetype fixed");
            PrintIndented("end object");
            PrintIndented(" ");
            //========================================
            PrintIndented("object opening \"outlet_External_Top\"");
            PrintIndented("    groups Openings");
            PrintIndented("    shape body_shape shape_quad");
            // Roof opening, which ends this layout as it ends the other five.
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  plane {1} ");
            PrintIndented("        setval point1 {" + m_origin + " " + m_height + " " + m_origin + "} point2 {" + m_breadth + " " + m_height + " " + m_length + "}  volume_flag {0} ");
            PrintIndented("    end shape");
            PrintIndented("    current_stype quad");
            PrintIndented("    creation_order 0");
            PrintIndented("    current_genus free");
            PrintIndented("    move_sections_together 1");
            PrintIndented("end object");
            PrintIndented(" ");
            //========================================
        }
    }
}
