/*
 * Holds one shared table of named colours, filled once in the private constructor and read through
 * a string indexer that returns each entry as a ColorComm. The Instance getter creates the table
 * lazily with double-checked locking, so every caller gets the same object and the constructor
 * runs at most once. Callers must use the exact key strings added in the constructor. Several
 * keys, such as the CRAC and PDU supply and return groups, carry identical components.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using System;

namespace Welvoro.CoolSim.Singletons
{
	public class CoolSimColors : SimpleContainerComm
	{
		/// <summary>
		/// volatile makes the reference written inside the lock visible to threads that read it in
		/// the unlocked first check.
		/// </summary>
		private static volatile CoolSimColors m_instance;
		private static object syncRoot = new Object();
		public static CoolSimColors Instance
		{
			get
			{
				// The outer null test skips the lock on every call after creation. The inner test,
				// inside the lock, stops a thread that was waiting on the lock from building a
				// second instance once another thread has set it.
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new CoolSimColors();
					}
				}

				return m_instance;
			}
		}

		/// <summary>
		/// Every entry is a ColorComm, so a named colour is handed out as one.
		/// </summary>
		public new ColorComm this[string name]
		{
			// The cast throws InvalidCastException for an entry of any other type. Because the
			// indexer is declared with new, it hides the base indexer only for callers holding a
			// CoolSimColors reference.
			get { return (ColorComm)base[name]; }
		}

		private CoolSimColors()
		{
			// Outline and arrow colours are separate keys even when their values match, as CRAC
			// Supply Outline and CRAC Supply Arrow do, so each can be changed alone.
			Add("CRAC Supply", new ColorComm(0, 1, 1, .5));
			Add("CRAC Supply Outline", new ColorComm(0, 1, 1, 1));
			Add("CRAC Supply Arrow", new ColorComm(0, 1, 1, 1));
			Add("CRAC Return", new ColorComm(1, 1, 0, .5));
			Add("CRAC Return Outline", new ColorComm(1, 1, 0, 1));
			Add("CRAC Return Arrow", new ColorComm(1, 1, 0, 1));
			Add("CRAC Turning Vane Arrow", new ColorComm(0.5, 1, .5, 1));
			Add("PDU Turning Vane Arrow", new ColorComm(0.5, 1, .5, 1));
			Add("Room Gridlines", new ColorComm(0,.5,0,1));
			Add("Room", new ColorComm(1, 1, 1, .5));
			Add("Axis Labels", new ColorComm(0, 0, .9, 1));
			Add("RackRow Frame", new ColorComm(1, 1, 1, 0));
			Add("RackRow Fill", new ColorComm( 1, 0.878431f, 0.7529411764705882f,1));
			Add("Rack Outline", new ColorComm(0, 0, 1, 1));
			Add("Rack Arrow", new ColorComm(0,.5,0,1));
			Add("Rack Arrow First", new ColorComm(.129f, .65f, .098f,1));
			Add("Rack Server", new ColorComm(.596f, .984f, .596f, 1));
			Add("Rack Blank", new ColorComm(0, 0, 0, 1));
			Add("Rack Gap", new ColorComm(1, 1, 1, 1));
			Add("Rack Server Outline", new ColorComm(0, 0, 1, 1));
			Add("Rack Frame", new ColorComm(.33f, .33f, .33f, 1));
			Add("Cable Cutout", new ColorComm(.647f, .165f, .165f, 1));
			Add("Cable Cutout Outline", new ColorComm(.647f, .165f, .165f, 1));
			Add("Tile", new ColorComm(.33f, .33f, .33f, .33f));
			Add("Tile Outline", new ColorComm(1, 0, 1, 1));
			Add("Duct", new ColorComm(0.557f,0.702f,0.773f, 0.75));
			Add("Diffuser", new ColorComm(.75, .75, .75, 1));
			Add("Duct Outline", new ColorComm(0.98f, 0.5, 0.447f, 1));
			Add("Diffuser Outline", new ColorComm(1,1, 0, 1));
			Add("Grill", new ColorComm(.3f, 1, .3f, .5));
			Add("Grill Outline", new ColorComm(.647f, .165f, .165f, 1));
			Add("SupCool Outline", new ColorComm(0, 0, 1, 1));
			Add("PDU Fill", new ColorComm(1, 0, 0, 1));
			Add("PDU Supply", new ColorComm(0, 1, 1, .5));
			Add("PDU Supply Outline", new ColorComm(0, 1, 1, 1));
			Add("PDU Supply Arrow", new ColorComm(0, 1, 1, 1));
			Add("PDU Return", new ColorComm(1, 1, 0, .5));
			Add("PDU Return Outline", new ColorComm(1, 1, 0, 1));
			Add("PDU Return Arrow", new ColorComm(1, 1, 0, 1));
			Add("Highlight Color", new ColorComm(1, .4f, 0, 1));
		}
	}
}
