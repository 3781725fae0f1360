/*
 * Flattens the box between the two corner points from geomComm onto one face plane, trims it along
 * a second axis by fractions of its extent, and prints the result.
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
		/// Set values for a face between two bounding face values (in the given direction).
		void SetFaceValuesBounded(dynamic geomComm, Int32 faceIndex, dynamic faceValue, string additionalValues, Int32 boundDirIndex, dynamic boundStart, dynamic boundEnd)
		{
			var p1 = new dynamic[]{ GetPoint1(geomComm,0), GetPoint1(geomComm,1), GetPoint1(geomComm,2) };
			// Both corners get the same value on the face axis, so the box collapses to a plane.
			p1[Axis(faceIndex)] = faceValue;
			var p2 = new dynamic[]{ GetPoint2(geomComm,0), GetPoint2(geomComm,1), GetPoint2(geomComm,2) };
			p2[Axis(faceIndex)] = faceValue;
			Int32 boundAxis = Axis(boundDirIndex);
			dynamic length = p2[boundAxis] - p1[boundAxis];
			// The start is saved here because the next line overwrites p1. For example, start 0,
			// length 10, boundStart 0.25 and boundEnd 0.75 give 2.5 to 7.5.
			dynamic start = p1[boundAxis];
			p1[boundAxis] = start + boundStart * length;
			p2[boundAxis] = start + boundEnd * length;
			PrintSetval(p1,p2,additionalValues);
		}
	}
}
