/*
 * Holds a single lazily created set of named constants: layout sizes, offsets, a grid alpha, the
 * application name and two integers. The constructor fills the set once, and typed properties read
 * entries back by key. Instance uses the same double-checked locking as the colour table, so all
 * callers share one object.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using System;

namespace Welvoro.CoolSim.Singletons
{
	public class CoolSimConstants : SimpleContainerComm
	{
		private static volatile CoolSimConstants m_instance;
		private static object syncRoot = new Object();

		public DoubleComm SpecificHeatConstanat
		{
			// The key must match the constructor's spelling exactly, Specific Heat Contant.
			// Because the getter uses as, an entry of another type yields null rather than an
			// exception.
			get { return this["Specific Heat Contant"] as DoubleComm; }
		}
		public DoubleComm UHeight
		{
			get { return this["UHeight"] as DoubleComm; }
		}

		public DoubleComm ServerGap
		{
			get { return this["Server Gap"] as DoubleComm; }
		}

		public DoubleComm GrillOffset
		{
			get { return this["Grill Offset"] as DoubleComm; }
		}

		public DoubleComm FloorGridAlpha
		{
			get { return this["Floor Grid Alpha"] as DoubleComm; }
		}

		public DoubleComm TileOffset
		{
			get { return this["Tile Offset"] as DoubleComm; }
		}

		public DoubleComm TileXZOffset
		{
			get { return this["Tile XZ Offset"] as DoubleComm; }
		}

		public StringComm ApplicationName
		{
			get { return this["Application Name"] as StringComm; }
		}

		public IntegerComm CSFTOC
		{
			get { return this["CSFTOC"] as IntegerComm; }
		}

		public static CoolSimConstants Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new CoolSimConstants();
					}
				}

				return m_instance;
			}
		}

		private CoolSimConstants()
		{
			// Server Gap is one tenth of UHeight: 0.004445 against 0.04445.
			Add("UHeight", new DoubleComm() { Value = 0.04445 });
			Add("Server Gap", new DoubleComm() { Value = 0.004445 });
			Add("Grill Offset", new DoubleComm() { Value = 0.0005 });
			Add("Floor Grid Alpha", new DoubleComm() { Value = 0.33 });
			Add("Tile Offset", new DoubleComm() { Value = 0.0005 });
			Add("Tile XZ Offset", new DoubleComm() { Value = 0 });
			Add("Application Name", new StringComm() { Value = "CoolSim" });
			Add("CSFTOC", new IntegerComm() { Value = 10 });
			// WELCOME has no typed property, so reading it takes the base indexer with this exact
			// key.
			Add("WELCOME", new IntegerComm() { Value = 1 });
			Add("Specific Heat Contant", new DoubleComm() { Value = 1010 });
		}
	}
}
