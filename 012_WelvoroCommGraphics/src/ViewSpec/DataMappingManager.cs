/*
 * Keeps a static record linking one main equipment object (named with Chiller, AHU, CRAC or
 * CoolingTower) to the GUIDs of pumps passed to doMapping. All state is static, so every caller
 * shares one main object and one current list, and DataMapDict is updated after each call once a
 * main object exists.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.Comm.Graphics.ViewSpec
{
	/// <summary>
	/// Keeps track of the objects mapped to a main object.
	/// </summary>
	public class DataMappingManager
	{
		static private string m_mainObj;
		static private List<string> m_mappedObjList;
		private static string mappedObj;
		static private string connectedLine;

		public static string DataMapFirstObject
		{
			get { return m_mainObj; }
			set { m_mainObj = value; }
		}

		public static List<string> MappedObjectList
		{
			get { return m_mappedObjList; }
			set
			{
				m_mappedObjList=value;
		   }
		}

		public static List<string> ConnectedLinesMappedList
		{
			// Forwards to CanvasLineManager.Instance; this class keeps no copy of its own.
			get { return CanvasLineManager.Instance.ConnectedLines; }
			set { CanvasLineManager.Instance.ConnectedLines = value; }

		}

		public static Dictionary<String, List<String>> DataMapDict { get { return m_dict; } set { m_dict = value; } }
		static Dictionary<string, List<string>> m_dict = new Dictionary<string, List<string>>();

		public static void doMapping(IGeometryComm geom)
		{
			if (DataMapFirstObject == null)
			{
				bool noList = MappedObjectList == null || MappedObjectList.Count == 0;
				// With no main object yet, an equipment name makes it the main object, while a
				// pump name starts a new list only when there is none; e.g. "Pump_1" then
				// "Chiller_A" leaves the chiller mapped to a list holding Pump_1.
				if (geom.Name.Contains("Chiller") || geom.Name.Contains("AHU") ||
					geom.Name.Contains("CRAC") || geom.Name.Contains("CoolingTower"))
				{
					DataMapFirstObject = geom.GUID;
					if (noList)
						MappedObjectList = new List<string>();
				}
				else if (noList && geom.Name.Contains("Pump"))
				{
					MappedObjectList = new List<string>();
					MappedObjectList.Add(geom.GUID);
				}
			}
			if (DataMapFirstObject == null)
			{
				return;
			}
			if (!(DataMapFirstObject == geom.GUID) && DataMapFirstObject != geom.GUID)
			{
				// A pump is added once per call: to the stored list, or else to the current list.
				// If the stored list is empty, the pump goes into whatever MappedObjectList
				// currently holds.
				if (geom.Name.Contains("Pump"))
				{
					// When the main object already has a non-empty stored list, that list becomes
					// the current one, so the pump is appended to the stored entry itself.
					if (DataMapDict.ContainsKey(DataMapFirstObject))
					{
						List<string> tempList = DataMapDict[DataMapFirstObject];

						if (tempList.Count != 0)
						{
							MappedObjectList = tempList;
						}
					}
					MappedObjectList.Add(geom.GUID);
				}
				else if (geom.Name.Contains("Chiller") || geom.Name.Contains("AHU") || geom.Name.Contains("CRAC") || geom.Name.Contains("CoolingTower"))
				{
					if (DataMapFirstObject == null)
					{
						DataMapFirstObject = geom.GUID;
					}
				}
			}
			// Stores the list reference, so later Add calls on MappedObjectList also change this
			// entry.
			DataMapDict[DataMapFirstObject] = MappedObjectList;
		}
	}



}
