/*
 * Holds GenerateModel helpers that size mesh grids, convert between axis names, normal vectors and
 * plane indices, compute a loss coefficient from an area, and write the external inlet fans and
 * outlet openings as model text. The grid helpers read a length through GetValueInUnits and turn
 * it, with the mesh density and sometimes the tile density, into cell counts, mostly with a
 * minimum for each density. Axes are numbered 0 for x, 1 for y and 2 for z throughout, matching
 * the plane values printed by the quadrant writers. Each quadrant writer reads the shared
 * enclosure extents, flow rates, temperature and flow angle fields, emits five objects through
 * PrintIndented, and calls SetAngle for each fan's direction.
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts {
public partial class GenerateModel: CompiledScriptEntry {

/// <summary>
/// Computes (0.707*(1-area)^0.375 + 1 - area)^2 / area^2 through the Py helpers, rejecting area 0
/// before the division. For area 0.5: 0.5^0.375 is about 0.771, times 0.707 about 0.545, plus 0.5
/// about 1.045, squared about 1.092, divided by 0.25 about 4.37. At area 1 the result is 0.
/// </summary>
private static double CalcXCoeffQ( double area)
{
    if (area == 0) {
        throw new ModelScriptDataError("GenerateModel.py: self.calcxcoeffq: invalid area");    
    }
    return Py.Div( Py.Pow( 0.707 * Py.Pow( 1 - area, 0.375) + 1 - area, 2 ), ( area * area ));  
}

/// <summary>
/// Returns the axis index of the first component whose absolute value is exactly 1, checking x,
/// then y, then z. Each component is read through its Value member and cast to double. A tilted
/// normal such as (0.6, 0.8, 0) matches none and yields -1, as does the zero vector.
/// </summary>
private static int GetPlaneFromNormalComm( dynamic normalVec ) {

    if ( Math.Abs( (double) ( normalVec[0].Value ) )  == 1 ) {
        return 0;   
    }
    else if ( Math.Abs( (double) ( normalVec[1].Value ) ) == 1 ) {
        return 1;
    }   
    else if ( Math.Abs( (double) ( normalVec[2].Value ) ) == 1 ) {
        return 2;
    } 
       
    return -1;
}

/// <summary>
/// Same test as GetPlaneFromNormalComm on a plain array, so both give the same index for the same
/// components, e.g. (0, -1, 0) gives 1.
/// </summary>
private static int GetPlaneFromNormalVector( double[] normalVec ) {
    if ( Math.Abs( normalVec[0] ) == 1 ) {
        return 0;   
    }
    else if ( Math.Abs( normalVec[1] ) == 1 ) {
        return 1;
    }   
    else if ( Math.Abs( normalVec[2] ) == 1 ) {
        return 2;
    } 
       
    return -1;
   
}

/// <summary>
/// Turns the text of axis into a unit vector along that axis, with the sign taken from the Negative
/// prefix, e.g. NegativeY gives (0, -1, 0). Any other text, including lower-case spellings, falls
/// through the switch and returns (0, 0, 0), which GetPlaneFromNormalVector maps to -1.
/// </summary>
private static double[] GetVectorFromAxis( object axis ) {
    double[] vec = new double[3];
    switch ( Py.Str( axis ) ) {
        case "X":
            vec[0] = 1;
            break;
        case "Y":
            vec[1] = 1;
            break;
        case "Z":
            vec[2] = 1;
            break;
        case "NegativeX":
            vec[0] = -1;
            break;
        case "NegativeY":
            vec[1] = -1;
            break;
        case "NegativeZ":
            vec[2] = -1;
            break;
    }
    return vec;
}

/// <summary>
/// Converts length to inches and divides by a cell size that depends on density (8 coarse, 6
/// medium, 5 otherwise), raising the quotient to at least 2, 3 or 4 before rounding. Example: 64 in
/// coarse gives 8; 10 in coarse gives 1.25, raised to 2. Any meshDensity other than Coarse or
/// Medium takes the last branch.
/// </summary>
private static int GetCracGridDimension( dynamic length, int meshDensity ) {
    
    double lengthIn = length.GetValueInUnits( "in" );
    if ( meshDensity == Coarse ) {
        return Py.Int(Py.Round( Math.Max ( lengthIn / 8, 2 ) ) );
    }
    else if ( meshDensity == Medium ) {
        return Py.Int(Py.Round( Math.Max( lengthIn/6, 3 ) ) );
    }
    else {
        return Py.Int(Py.Round( Math.Max( lengthIn / 5, 4 ) ) );
    }
}

/// <summary>
/// Returns a fixed three-entry array; only non-coarse meshes with at most 0.035 tiles per square
/// foot get {3,2,3}. The threshold is inclusive here, while GetRackGridDimension tests tilepersft
/// &lt; 0.035, so at exactly 0.035 the two take different branches.
/// </summary>
private static int[] GetTileGridDimensions( double tilepersft, int meshDensity ) {
 
    if ( meshDensity == Coarse ) {
        return new int[3]{ 2,2,2 };
    }
    else if ( tilepersft <= 0.035 ) {
        return new int[3]{ 3,2,3 };
    }
    else {
        return new int[3]{ 2,2,2 };
    }
}

/// <summary>
/// Writes five objects for an enclosure spanning m_origin to m_breadth in x, m_origin to m_height
/// in y and m_origin to m_length in z: outlet openings on the z = m_length and x = m_breadth walls,
/// fans on the z = m_origin and x = m_origin walls, and an outlet across the top. Each plane value
/// is the axis held constant, and every shape repeats the same two corners, once with plane and
/// once with volume_flag.
/// </summary>
private void ExternalFourthQuadrant()
{

PrintIndented("object opening \"outlet_ExternalIO_3\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_length+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  plane {2} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_length+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("    end shape");
PrintIndented("    current_stype quad");
PrintIndented("    creation_order 0");
PrintIndented("    current_genus free");
PrintIndented("    move_sections_together 1");
PrintIndented("end object");
PrintIndented(" ");
PrintIndented("object opening \"outlet_ExternalIO_2\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_breadth+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  plane {0} ");
PrintIndented("        setval point1 {"+m_breadth+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("    end shape");
PrintIndented("    current_stype quad");
PrintIndented("    creation_order 0");
PrintIndented("    current_genus free");
PrintIndented("    move_sections_together 1");
PrintIndented("end object");
PrintIndented(" ");
// This fan covers an x-y wall, so it takes m_flowrateXYplane; its shape also gets a setunits line
// putting its geometry in feet, which the openings do not carry.
PrintIndented("object fan \"inlet_ExternalIO_0\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_origin+"}  plane {2} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_origin+"}  volume_flag {0} ");
PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
PrintIndented("    end shape");
PrintIndented("    flowtype volume");
PrintIndented("    vol_flow "+m_flowrateXYplane);
PrintIndented("    inlet_temp "+m_temperature);
PrintIndented("    dir_spec given");
// Each fan here passes its own wall's plane to SetAngle, with the angle offset from m_flowAngle by 90 degrees. The six
// returned strings are printed in x, z, y order.
var plane2Angles = SetAngle( 2, m_flowAngle + 90);
        // These six locals are declared once here and reassigned for the next fan.
        string xvec  = plane2Angles.Item1;
        string zvec  = plane2Angles.Item2;
        string yvec  = plane2Angles.Item3;
        string xangle = plane2Angles.Item4;
        string zangle = plane2Angles.Item5;
        string yangle = plane2Angles.Item6;
PrintIndented("    xvec " + xvec );
PrintIndented("    zvec "+ zvec );
PrintIndented("    yvec "+ yvec );
PrintIndented("    xangle "+ xangle );
PrintIndented("    zangle "+ zangle );
PrintIndented("    yangle "+ yangle );
PrintIndented("    curvetype fixed");
PrintIndented("end object");
PrintIndented(" ");
// The fan on the z-y wall at x = m_origin uses m_flowrateZYplane and plane 0 for its direction.
PrintIndented("object fan \"inlet_ExternalIO_1\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_origin+" "+m_height+" "+m_length+"}  plane {0} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_origin+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
PrintIndented("    end shape");
PrintIndented("    flowtype volume");
PrintIndented("    vol_flow "+m_flowrateZYplane);
PrintIndented("    inlet_temp "+m_temperature);
var plane0Angles = SetAngle( 0, m_flowAngle + 90);
         xvec  = plane0Angles.Item1;
         zvec  = plane0Angles.Item2;
         yvec  = plane0Angles.Item3;
         xangle = plane0Angles.Item4;
         zangle = plane0Angles.Item5;
         yangle = plane0Angles.Item6;
PrintIndented("    dir_spec given");
PrintIndented("    xvec "+ xvec );
PrintIndented("    zvec "+ zvec );
PrintIndented("    yvec "+ yvec );
PrintIndented("    xangle "+ xangle );
PrintIndented("    zangle "+ zangle );
PrintIndented("    yangle "+ yangle );
PrintIndented("    curvetype fixed");
PrintIndented("end object");
PrintIndented(" ");
// The top outlet lies at y = m_height across the full x and z extent, and both quadrant writers
// emit it identically.
PrintIndented("object opening \"outlet_External_Top\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_height+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  plane {1} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_height+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("    end shape");
PrintIndented("    current_stype quad");
PrintIndented("    creation_order 0");
PrintIndented("    current_genus free");
PrintIndented("    move_sections_together 1");
PrintIndented("end object");
PrintIndented(" ");
}

/// <summary>
/// Writes the same five object names as ExternalFourthQuadrant but on other walls: outlets on x =
/// m_breadth and z = m_origin, fans on x = m_origin and z = m_length, plus the same top outlet.
/// Compared with the fourth-quadrant layout, the x-y fan moves from the z = m_origin wall to the z
/// = m_length wall, while the fan on x = m_origin keeps its wall.
/// </summary>
private void ExternalFirstQuadrant()
{


PrintIndented("object opening \"outlet_ExternalIO_3\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_breadth+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  plane {0} ");
PrintIndented("        setval point1 {"+m_breadth+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("    end shape");
PrintIndented("    current_stype quad");
PrintIndented("    creation_order 0");
PrintIndented("    current_genus free");
PrintIndented("    move_sections_together 1");
PrintIndented("end object");
PrintIndented(" ");
PrintIndented("object opening \"outlet_ExternalIO_2\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_origin+"}  plane {2} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_origin+"}  volume_flag {0} ");
PrintIndented("    end shape");
PrintIndented("    current_stype quad");
PrintIndented("    creation_order 0");
PrintIndented("    current_genus free");
PrintIndented("    move_sections_together 1");
PrintIndented("end object");
PrintIndented(" ");
// Same wall, flow rate and plane 0 direction as inlet_ExternalIO_1 in the fourth-quadrant layout,
// written under the other name.
PrintIndented("object fan \"inlet_ExternalIO_0\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_origin+" "+m_height+" "+m_length+"}  plane {0} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_origin+"} point2 {"+m_origin+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
PrintIndented("    end shape");
PrintIndented("    flowtype volume");
PrintIndented("    vol_flow "+m_flowrateZYplane);
PrintIndented("    inlet_temp "+m_temperature);
var plane0Angles = SetAngle( 0, m_flowAngle + 90);
         string xvec  = plane0Angles.Item1;
         string zvec  = plane0Angles.Item2;
         string yvec  = plane0Angles.Item3;
         string xangle = plane0Angles.Item4;
         string zangle = plane0Angles.Item5;
         string yangle = plane0Angles.Item6;
PrintIndented("    dir_spec given");
PrintIndented("    xvec "+ xvec );
PrintIndented("    zvec "+ zvec );
PrintIndented("    yvec "+ yvec );
PrintIndented("    xangle "+ xangle );
PrintIndented("    zangle "+ zangle );
PrintIndented("    yangle "+ yangle );
PrintIndented("    curvetype fixed");
PrintIndented("end object");
PrintIndented(" ");
PrintIndented("object fan \"inlet_ExternalIO_1\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_length+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  plane {2} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_origin+" "+m_length+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("        setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
PrintIndented("    end shape");
PrintIndented("    flowtype volume");
PrintIndented("    vol_flow "+m_flowrateXYplane);
PrintIndented("    inlet_temp "+m_temperature);
// As in the fourth-quadrant version, this fan on a z-constant wall passes plane 2 to SetAngle.
var plane2Angles = SetAngle( 2, m_flowAngle + 90);
         xvec  = plane2Angles.Item1;
         zvec  = plane2Angles.Item2;
         yvec  = plane2Angles.Item3;
         xangle = plane2Angles.Item4;
         zangle = plane2Angles.Item5;
         yangle = plane2Angles.Item6;
PrintIndented("    dir_spec given");
PrintIndented("    xvec "+ xvec );
PrintIndented("    zvec "+ zvec );
PrintIndented("    yvec "+ yvec );
PrintIndented("    xangle "+ xangle );
PrintIndented("    zangle "+ zangle );
PrintIndented("    yangle "+ yangle );
PrintIndented("    curvetype fixed");
PrintIndented("end object");
PrintIndented(" ");
PrintIndented("object opening \"outlet_External_Top\"");
PrintIndented("    groups Openings");
PrintIndented("    shape body_shape shape_quad");
PrintIndented("        setval point1 {"+m_origin+" "+m_height+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  plane {1} ");
PrintIndented("        setval point1 {"+m_origin+" "+m_height+" "+m_origin+"} point2 {"+m_breadth+" "+m_height+" "+m_length+"}  volume_flag {0} ");
PrintIndented("    end shape");
PrintIndented("    current_stype quad");
PrintIndented("    creation_order 0");
PrintIndented("    current_genus free");
PrintIndented("    move_sections_together 1");
PrintIndented("end object");
PrintIndented(" ");
}

/// <summary>
/// GetIndex1FromPlane and GetIndex2FromPlane together give the two axes lying in a plane: plane 0
/// gives (1, 2), plane 1 gives (0, 2), plane 2 gives (0, 1). Any other value, including the -1 from
/// the normal lookups, is treated like plane 2.
/// </summary>
static private int GetIndex1FromPlane( int plane ) {
    if ( plane == 0 ) {
        return 1;
    }
    else {
        return 0;
    }
}

/// <summary>
/// The second in-plane axis is z, except for a z-constant plane, where it is y.
/// </summary>
static private int GetIndex2FromPlane( int plane ) {
    if ( plane == 0 || plane == 1 ) {
        return 2;
    }
    else {
        return 1;
    }
}

/// <summary>
/// Returns object because the branches differ in type: coarse yields a rounded int, while medium
/// and fine return the unrounded inch length divided by 5 or 6 as a double, e.g. 32 in medium gives
/// 6.4.
/// </summary>
private static object GetFloorGridDimension( dynamic length, int meshDensity )
{
    double lengthIn = length.GetValueInUnits( "in" );
    if ( meshDensity == Coarse ) {
        // For any nonzero length under 48 in, lengthIn / checknum is 4, so the coarse grid has 4
        // cells; from 48 in upward it is length / 4 rounded, e.g. 48 in gives 12. A zero length
        // skips the first branch and returns 0.
        double checknum = lengthIn / 4;
        if ( lengthIn < 48 && checknum !=0) {
            return Py.Int(Py.Round( lengthIn / checknum ) );
        }
        return Py.Int(Py.Round( lengthIn / 4 ) );
    }
    else if ( meshDensity == Medium ) {
        return lengthIn / 5;
    }
    else {
        return lengthIn / 6;
    }
}

/// <summary>
/// Uses the length in feet as the cell count, with a minimum of 2 coarse, 3 medium, and on other
/// densities 4 when tiles per square foot is below 0.035, else 3. Example: 2.5 ft on a fine mesh at
/// 0.02 tiles gives 4; 10 ft gives 10.
/// </summary>
private static int GetRackGridDimension( dynamic length, double tilepersft, int meshDensity ) {
    double lengthFt = length.GetValueInUnits( "ft" ) ;
    if ( meshDensity == Coarse ) {
        return Py.Int(Py.Round( Math.Max( lengthFt, 2) ) );    
    }
    else if ( meshDensity == Medium ) {
        return Py.Int(Py.Round( Math.Max( lengthFt, 3 ) ) );
    }   
    else {
        if ( tilepersft < 0.035 ) {
            return Py.Int(Py.Round( Math.Max( lengthFt, 4 ) ) );
        }
        else { 
            return Py.Int(Py.Round( Math.Max( lengthFt, 3) ) );    
        }
    }   
}

/// <summary>
/// Fixed count: 3 for coarse meshes, 4 for every other density value.
/// </summary>
private static int GetSupCoolGridDimension( int meshDensity ) {
    if ( meshDensity == Coarse ) {
        return 3;
    }
    else {
        return 4;
    }
}


} // class
} // namespace
