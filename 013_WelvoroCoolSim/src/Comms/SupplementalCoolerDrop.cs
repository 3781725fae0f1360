/*
 * Turns a stored kelvin setting into a drop in kelvin, with two fixed cases ahead of the
 * conversion the caller supplies.
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
{
    public static class SupplementalCoolerDrop
    {
        public const double StockDefaultKelvin = 266.4833;
        public const double StockDefaultDropKelvin = 11.11111111111111;

        public static double DropKelvin(double storedKelvin, Func<double, double> toShown, Func<double, double> shownAsDropKelvin)
        {
            if (storedKelvin == 0.0)
            {
                return 0.0;
            }

            // A stored value within 0.001 K of StockDefaultKelvin, such as 266.48, returns
            // StockDefaultDropKelvin without calling either converter.
            if (Math.Abs(storedKelvin - StockDefaultKelvin) < 0.001)
            {
                return StockDefaultDropKelvin;
            }

            // Otherwise toShown runs first and its result goes to shownAsDropKelvin.
            var shownValue = toShown(storedKelvin);
            return shownAsDropKelvin(shownValue);
        }
    }
}
