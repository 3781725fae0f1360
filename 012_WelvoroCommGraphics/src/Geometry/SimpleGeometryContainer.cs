/*
 * Serializable geometry container with no members of its own; all of its behavior comes from
 * GeometryContainer.
 */
using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Extensions;

using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;


namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// Marks the type for runtime serialization alongside its base state.
    /// </summary>
    [Serializable]
    public class SimpleGeometryContainer : GeometryContainer
    {
		public SimpleGeometryContainer() : base()
		{
		}
	}
}
