using System;
using System.Collections.Generic;
using System.Linq;


namespace Welvoro.Comm.Graphics.Utility
{
    public static class Intersection
    {

        /// <summary>
        /// Determines if two points are equal
        /// </summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
        /// <returns></returns>
        private static bool PairMatch(Comm.Base.CBPair<double, double> p1, Comm.Base.CBPair<double, double> p2)
        {
            if ((p1.First == p2.First) && (p1.Second == p2.Second))
                return true;
            else
                return false;
        }

        /// <summary>
        /// determine if point p lies to the left or right of a line
        /// </summary>
        /// <param name="seg"></param>
        /// <param name="p"></param>
        /// <returns></returns>
        static private double IsLeft(LineSeg seg, Comm.Base.CBPair<double, double> p)
        {
            // Cross product of (P1-P0) and (p-P0); sign gives the side. Example: P0=(0,0),
            // P1=(2,0), p=(1,1) gives 2*1 - 1*0 = 2.
            return ( ((seg.P1.First - seg.P0.First) * (p.Second - seg.P0.Second)) - 
                ((p.First - seg.P0.First) * (seg.P1.Second - seg.P0.Second))   );

        }

        /// <summary>
        /// Compare for FINDING intersections only. If we want to find touching or proper intersections
        /// the algorithm is slightly different
        /// 
        /// segments are on each other (collinear), or either endpoint of 
        /// one of the segments lines on the other segment 
        /// </summary>
        /// <param name="s1"></param>
        /// <param name="s2"></param>
        /// <returns></returns>
        static public bool IntersectSegs(LineSeg s1, LineSeg s2)
        {
            // Any shared endpoint returns false before the orientation tests, so edges meeting at
            // a polygon corner never count as crossing, even when they overlap collinearly.
            if (PairMatch(s1.P0, s2.P0) || PairMatch(s1.P0, s2.P1) ||
                PairMatch(s1.P1, s2.P0) || PairMatch(s1.P1, s2.P1))
                return false;

            LineSeg n1 = new LineSeg(s1.LeftPoint, s1.RightPoint);
            double r0 = IsLeft(n1, s2.LeftPoint);
            double r1 = IsLeft(n1, s2.RightPoint);
            // Product positive means both endpoints of s2 are strictly on the same side of s1's
            // line. A zero product (an endpoint on the line, or collinear) passes through and
            // counts as an intersection.
            if ((r0 * r1) > 0)
                return false;

            LineSeg n2 = new LineSeg(s2.LeftPoint, s2.RightPoint);
            r0 = IsLeft(n2, s1.LeftPoint);
            r1 = IsLeft(n2, s1.RightPoint);
            if ((r0 * r1) > 0)
                return false;

            return true;
        }

        private static int CompareSegmentsByStartX(LineSeg s1, LineSeg s2)
        {
            if (s1.LeftPoint.First < s2.LeftPoint.First)
                return -1;
            else if (s1.LeftPoint.First > s2.LeftPoint.First)
                return 1;
            else if (s1.LeftPoint.Second < s2.LeftPoint.Second)
                return -1;
            else if (s1.LeftPoint.Second > s2.LeftPoint.Second)
                return 1;
            else
                return 0;
        }

        private static int CompareSegmentsByLastY(LineSeg s1, LineSeg s2)
        {
            // LastY is whatever the last GetY call stored, so GetY must be run on both segments at
            // the same x before this ordering means anything.
            if (s1.LastY < s2.LastY)
                return -1;
            else if (s1.LastY > s2.LastY)
                return 1;
            else
                return 0;
        }

        /// <summary>
        ///  Given points belonging to a single polygon (N to M...no polygon with crossed connecting lines)
        ///  Find if any two lines in the polygon cross. If so then the polygon is tainted and should not be rendered.
        ///  
        ///  Note that any two lines in the list can also be comprised of touching points...these should not count as intersections.
        ///  
        ///  Assume that the points are added in order.
        /// </summary>
        /// <param name="linesegs">LineSeg list</param>
        /// <returns>True if intersections are found</returns>
        static public bool HasIntersections(this List<LineSeg> linesegs)
        {
            // sweep line data structures

            // Sorted by event x
            List<KeyValuePair<double, LineSeg>> eventQueue = new List<KeyValuePair<double, LineSeg>>();
            foreach (LineSeg s in linesegs)
            {
                // One event at each end of every segment; equal x values are allowed, and at the
                // same x start events come before end events.
                eventQueue.Add(new KeyValuePair<double, LineSeg>(s.LeftPoint.First, s));
                eventQueue.Add(new KeyValuePair<double, LineSeg>(s.RightPoint.First, s));
            }
            eventQueue = eventQueue.OrderBy(e => e.Key).ThenBy(e => e.Key == e.Value.LeftPoint.First ? 0 : 1).ToList();


            // sorted by segment y...since it represents the sweep line
            List<LineSeg> sweepLine = new List<LineSeg>();
            IComparer<LineSeg> byLastY = Comparer<LineSeg>.Create(CompareSegmentsByLastY);

            foreach (KeyValuePair<double, LineSeg> e in eventQueue)
            {
                double x = e.Key;
                LineSeg s = e.Value;
                // A segment not yet in the sweep line is at its start event; otherwise this is its
                // end event.
                if (!sweepLine.Contains(s)) // start of some segment(s)
                {
                    sweepLine.Add(s);

                    // compute new y values for sweepline...probably should optimize this
                    // we could keep y for each sweepline entry and recompute when
                    // x sweepline changes..
                    foreach (LineSeg s2 in sweepLine)
                    {
                        // GetY throws when x lies outside a segment's x range; end events take
                        // each segment out of the sweep line before x passes its right end.
                        s2.GetY(x);
                    }
                    // sort for binary search
                    sweepLine.Sort(CompareSegmentsByLastY);

                    // see if this plus the segment above and below intersect
                    int i;
                    // BinarySearch compares LastY only, so when two entries share the same y at x
                    // it may return the index of the other one rather than s.
                    i = sweepLine.BinarySearch(s, byLastY);
                    if (i < 0)
                        throw new System.Exception("HasIntersections failed to find left segment in sweepline");

                    if (i+1 < sweepLine.Count)
                    {
                        LineSeg sNext = sweepLine[i + 1];
                        if (IntersectSegs(s, sNext))
                            return true;
                    }

                    if (i > 0)
                    {
                        LineSeg sPrev = sweepLine[i - 1];
                        if (IntersectSegs(s, sPrev))
                            return true;
                    }
                }
                else
                {
                    // "end" of one or more segments

                    // compute new y values for sweepline...probably should optimize this
                    // we could keep y for each sweepline entry and recompute when
                    // x sweepline changes..
                    foreach (LineSeg s2 in sweepLine)
                    {
                        s2.GetY(x);
                    }
                    // sort for binary search
                    sweepLine.Sort(CompareSegmentsByLastY);

                    // see if the segment above and below this one intersect...some may have been removed in previous iterations.
                    // we'll exit if they
                    // intersect...the final thing left to do then is to remove this segment from the sweepline
                    int i;
                    i = sweepLine.BinarySearch(s, byLastY);
                    if (i < 0)
                        throw new System.Exception("HasIntersections failed to find right segment in sweepline");

                    if (i > 0)
                    {
                        if (i + 1 < sweepLine.Count)
                        {
                            LineSeg prev = sweepLine[i - 1];
                            LineSeg next = sweepLine[i + 1];

                            if (IntersectSegs(prev, next))
                                return true;
                        }
                    }

                    sweepLine.Remove(s);
                }
            }
            return false;
        }

    }

    public class LineSeg : List<Comm.Base.CBPair<double, double>>
    {
        protected double mSlope;
        protected double mLastY;

        public Comm.Base.CBPair<double, double> P0
        {
            get { return this[0]; }
        }

        public Comm.Base.CBPair<double, double> P1
        {
            get { return this[1]; }
        }

        public Comm.Base.CBPair<double, double> LeftPoint
        {
            get
            {
                // Ties in x pick P1, while RightPoint picks P1 too, so a vertical segment has the
                // same left and right point.
                if (P0.First < P1.First)
                    return P0;
                else
                    return P1;
            }
        }

        public Comm.Base.CBPair<double, double> RightPoint
        {
            get
            {
                if (P0.First > P1.First)
                    return P0;
                else
                    return P1;
            }
        }

        public double Slope
        {
            get { return mSlope; }
        }

        /// <summary>
        /// after a GetY the y is stored here...for sorting
        /// </summary>
        public double LastY
        {
            get { return mLastY; }
        }

        public LineSeg(double x0, double y0, double x1, double y1)
        {
            this.Add(new Comm.Base.CBPair<double, double>(x0, y0));
            this.Add(new Comm.Base.CBPair<double, double>(x1, y1));
            ComputeSlope();
        }

        public LineSeg(Comm.Base.CBPair<double, double> p0, Comm.Base.CBPair<double, double> p1)
        {
            this.Add(p0);
            this.Add(p1);
            ComputeSlope();
        }


        /// <summary>
        /// PURPOSE:  Compute y given x for this line
        ///           Line slope is already known (to prevent needing 2 DIV operations with every call
        /// </summary>
        /// <param name="x">desired x value</param>
        /// <returns>Computed y value for passed x value on this line</returns>
        public double GetY(double x)
        {
            if (x > RightPoint.First)  throw new System.Exception("Point Not in Segment (x too large)");
            Comm.Base.CBPair<double, double> p1 = LeftPoint;            
            if (x < p1.First) throw new System.Exception("Point Not in Segment (x too small)");

            // Example: left point (0,1), slope 2, x=3 gives 1 + 3*2 = 7, which is also stored in
            // LastY for sorting.
            mLastY = (p1.Second + ((x - p1.First) * Slope));
            return mLastY;            
        }

        /// <summary>
        /// Compute and store slope of line given already known end points
        /// </summary>
        private void ComputeSlope()
        {
            Comm.Base.CBPair<double, double> p0 = LeftPoint;
            Comm.Base.CBPair<double, double> p1 = RightPoint;
            // Equal x for both ends divides by zero: a vertical edge gives an infinite slope, and
            // identical points give NaN, both silently carried into GetY.
            mSlope = (p1.Second - p0.Second) / (p1.First - p0.First);       //will blowup if points are same (no check done here)
        }

    }

}
