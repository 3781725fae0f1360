/*
 * Maintains an editable working copy of the objects found through DataPath. ReloadData duplicates
 * each match into DataCopy and calls UpdateDefaults to build a matching snapshot in Defaults.
 * Edits are made on the copies. ApplyData writes them back onto the sources by name, and ResetData
 * rebuilds DataCopy from Defaults. Renaming happens in two steps: RenameDataLocally reserves names
 * at once, and ApplyReservedDataNames later applies them to the sources. The child containers are
 * created in the constructor and fetched by fixed name through the indexer.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Welvoro.Comm.Extensions
{
	public class VirtualDataHandlerComm : DocumentComm, IVirtualDataHandlerComm
	{

		/// <summary>
		/// Search path passed to SearchManager.PathSearch to find the source objects; when null or
		/// empty, reload, defaults and renaming do nothing with sources.
		/// </summary>
		protected string m_dataPath;
		protected string m_recorderPath;
		protected string m_transformPath;
		protected string m_defaultsPath;
		protected DataHandlerStatus m_status;
		/// <summary>
		/// Positional list: entry i is the name reserved for the i-th result of
		/// PathSearch(DataPath), and an empty entry means no rename at that position.
		/// </summary>
		protected List<string> m_reservedNamesLocally;
		/// <summary>
		/// Keyed by data item name; GetDI runs the transformer stored under the requested name
		/// before reading the value.
		/// </summary>
		private Dictionary<string, IDataTransformerComm> m_transCache;

		#region Properties

		[StateProperty(FieldTypes.Text)]
		[Category("VirtualDataHandlerComm")]
		[Description("The path of the associated data.")]
		public String DataPath
		{
			get { return m_dataPath; }
			set { m_dataPath = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("VirtualDataHandlerComm")]
		[Description("The path of the associated data.")]
		public String RecorderPath
		{
			get { return m_recorderPath; }
			set { m_recorderPath = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("VirtualDataHandlerComm")]
		[Description("The path of the associated data.")]
		public String TransformersPath
		{
			get { return m_transformPath; }
			set { m_transformPath = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("VirtualDataHandlerComm")]
		[Description("The path of the associated data.")]
		public String DefaultsPath
		{
			get { return m_defaultsPath; }
			set { m_defaultsPath = value; }
		}

		[StateProperty(FieldTypes.String50)]
		[Category("VirtualDataHandlerComm")]
		[Description("The path of the associated data.")]
		public DataHandlerStatus Status
		{
			get { return m_status; }
			set { m_status = value; }
		}

		[Browsable(false)]
		public IContainerComm Validations
		{
			// Each container property looks up the entry added under the same name in the
			// constructor, and yields null through "as" if that entry is not of the expected type.
			get { return this["Validations"] as IContainerComm; }
		}

		[Browsable(false)]
		public IContainerComm Defaults
		{
			get { return this["Defaults"] as IContainerComm; }
		}

		[Browsable(false)]
		public IContainerComm DataCopy
		{
			get { return this["DataCopy"] as IContainerComm; }
		}

		[Browsable(false)]
		public IContainerComm Transforms
		{
			get { return this["Transforms"] as IContainerComm; }
		}

		[Browsable(false)]
		public ITemporaryContainer Temporary
		{
			get { return this["Temporary"] as ITemporaryContainer; }
		}

		[Browsable(false)]
		public IContainerComm Log
		{
			get { return this["Log"] as IContainerComm; }
		}
		#endregion Properties

		/// <summary>
		/// Status stays Uninitialized until Initialize moves it to Unchanged.
		/// </summary>
		public VirtualDataHandlerComm()
		{
			m_status = DataHandlerStatus.Uninitialized;
			m_transCache = new Dictionary<string, IDataTransformerComm>();
			m_reservedNamesLocally = new List<string>();
			Add("Validations", new SimpleContainerComm());
			Add("Defaults", new SimpleContainerComm());
			Add("DataCopy", new SimpleContainerComm());
			Add("Transforms", new SimpleContainerComm());
			Add("Temporary", new TemporaryContainer());
			Add("Log", new SimpleContainerComm());
		}

		/// <summary>
		/// Retrieves the container in which recorders are stored.
		/// </summary>
		/// <param name="context">The context of this comm</param>
		/// <returns>THe container of the recorders</returns>
		public virtual IDocumentComm GetRecorder(ICommContext context)
		{
			// The result is passed as the recorder to every duplication call in this class, so
			// with no RecorderPath the copies record against this object.
			if (string.IsNullOrEmpty(RecorderPath))
			{
				return this;
			}
			return this.FindObject<IDocumentComm>(RecorderPath, context);
		}

		/// <summary>
		/// A transformer cached under the name runs first, so the value read from DataCopy reflects
		/// its output.
		/// </summary>
		public T GetDI<T>(string name, CommandEventArgs args) where T : IAtomComm
		{
			//calcualte this DI
			if (m_transCache.ContainsKey(name))
			{
				m_transCache[name].Run(this, args);
			}
			return DataCopy.FindObject<T>(name, args.Context);
		}

		public void SetDI<T>(string name, T value, CommandEventArgs args) where T : IAtomComm
		{
		}

		public CBPair<bool, string> IsValid<T>(string name, T value, CommandEventArgs args) where T : IAtomComm
		{
			CBPair<bool, string> retVal = new CBPair<bool, string>();

			return retVal;
		}

		public T GetTemp<T>(string name, CommandEventArgs args) where T : IAtomComm
		{
			return default(T);
		}

		public void SetTemp<T>(string name, T value, CommandEventArgs args) where T : IAtomComm
		{
		}

		/// <summary>
		/// A virtual handler loads nothing here; data only appears after ReloadData.
		/// </summary>
		public void Initialize(ICommContext context)
		{
			//nothing to do for virtual
			Status = DataHandlerStatus.Unchanged;
		}

		/// <summary>
		/// Names are comma separated and matched by position to the PathSearch results. For
		/// example, with "A,B" and two sources, A is reserved in source 0's parent and B in source
		/// 1's parent. If a parent refuses a name, the method returns false at once and the
		/// previous reserved list is kept.
		/// </summary>
		public bool RenameDataLocally(string names, ICommContext context)
		{
			List<string> compareNames = StringUtilities.SplitByComma(names);
			List<string> newReservedNames = new List<string>();
			if (!String.IsNullOrEmpty(DataPath))
			{
				List<ICommBase> dataCopies = SearchManager.Instance.PathSearch(DataPath, context);
				// Stops at the shorter of the two lists, so names beyond the number of sources are
				// dropped.
				for (int i = 0; i < compareNames.Count && i < dataCopies.Count; i++)
				{
					string newName = compareNames[i];
					string rsrvdName = "";
					if (!string.IsNullOrWhiteSpace(newName))
					{
						IContainerComm container = dataCopies[i].Parent;
						if (container != null)
						{
							if (!container.ReserveName(newName))
							{
								//cannot set due to name existing in parent
								return false;
							}
							else if (m_reservedNamesLocally.Count > i)
							{
								if (!String.IsNullOrWhiteSpace(m_reservedNamesLocally[i]))
								{
									//unreserve old name
									container.UnreserveName(m_reservedNamesLocally[i]);
								}
							}
							rsrvdName = newName;
						}
						else//still try to update comms through defaults and temp
							rsrvdName = newName;
					}
					// A blank entry still adds "" so that positions stay aligned with the sources.
					newReservedNames.Add(rsrvdName);
				}
				// Renames the local copies. DataCopy[i] and Defaults[i] are taken as the copies of
				// source i, which relies on the order ReloadData and UpdateDefaults added them in.
				for (int i = 0; i < newReservedNames.Count; i++)
				{
					string newName = newReservedNames[i];
					if (!string.IsNullOrWhiteSpace(newName))
					{
						if (DataCopy.ReserveName(newName))
						{
							DataCopy.ApplyReserved(newName, DataCopy[i]);
						}
						if (Defaults.ReserveName(newName))
						{
							Defaults.ApplyReserved(newName, Defaults[i]);
						}
					}
				}
			}
			// Replaced even when every entry is blank; ApplyReservedDataNames consumes this list.
			m_reservedNamesLocally = newReservedNames;
			return true;
		}

		/// <summary>
		/// Searches DataPath again and applies each reserved name to the matching source through
		/// its parent, then raises a "Renamed" notification. Clearing the list afterwards makes a
		/// second call do nothing until names are reserved again.
		/// </summary>
		public void ApplyReservedDataNames(ICommContext context)
		{
			if (!String.IsNullOrEmpty(DataPath) && m_reservedNamesLocally.Count > 0)
			{
				List<ICommBase> dataCopies = SearchManager.Instance.PathSearch(DataPath, context);
				for (int i = 0; i < m_reservedNamesLocally.Count && i < dataCopies.Count; i++)
				{
					string newName = m_reservedNamesLocally[i];
					if (!string.IsNullOrWhiteSpace(newName))
					{
						dataCopies[i].Parent.ApplyReserved(newName, dataCopies[i]);
						dataCopies[i].NotifyContainerChange("Renamed", dataCopies[i]);
					}
				}
				m_reservedNamesLocally.Clear();
			}
		}

		public override void DuplicateStatusInformer(ICommBase orig, ICommBase copy, DuplicationTypes dupType, DuplicationStatus status, Dictionary<string, object> info, ICommContext context)
		{
			base.DuplicateStatusInformer(orig, copy, dupType, status, info, context);
		}

		/// <summary>
		/// Both containers are cleared first, so an empty DataPath leaves them empty. Document
		/// comms whose EditorHandlingHint is not CopyFromStr are given DataCopy as the target of
		/// DuplicateForEditing. Every other object is duplicated under its own name and added
		/// explicitly.
		/// </summary>
		public void ReloadData(ICommContext context)
		{
			this.DataCopy.ClearAll();
			this.Defaults.ClearAll();
			if (!String.IsNullOrEmpty(DataPath))
			{
				foreach (ICommBase cb in SearchManager.Instance.PathSearch(DataPath, context))
				{
					string iden = cb.Name;
					IDocumentComm docComm = cb as IDocumentComm;
					if (docComm != null && docComm.EditorHandlingHint != Containers.EditorHandlingHintType.CopyFromStr)
					{
						ICommBase lastComm = docComm.DuplicateForEditing(DataCopy, GetRecorder(context), context.CurrentReporter, context);
					}
					else
					{
						IGuidComm newDocComm = cb.Duplicate(iden, DataCopy, GetRecorder(context), context) as IGuidComm;
						DataCopy.Add(iden, newDocComm);
					}
				}
				// Defaults is rebuilt from the same sources so that ResetData can later restore
				// this loaded state.
				UpdateDefaults(context);
			}
		}

		/// <summary>
		/// Uses the same per-object choice as ReloadData, but targets Defaults, giving the snapshot
		/// that ResetData duplicates from.
		/// </summary>
		public void UpdateDefaults(ICommContext context)
		{
			this.Defaults.ClearAll();
			if (!String.IsNullOrEmpty(DataPath))
			{
				foreach (ICommBase cb in SearchManager.Instance.PathSearch(DataPath, context))
				{
					IDocumentComm docComm = cb as IDocumentComm;
					string name = cb.Name;
					if (docComm != null && docComm.EditorHandlingHint != Containers.EditorHandlingHintType.CopyFromStr)
					{
						ICommBase lastComm = docComm.DuplicateForEditing(Defaults, GetRecorder(context), context.CurrentReporter, context);
					}
					else
					{
						IGuidComm newDocComm = cb.Duplicate(name, Defaults, GetRecorder(context), context) as IGuidComm;
						Defaults.Add(name, newDocComm);
					}
				}
			}
		}

		/// <summary>
		/// With remove true, an entry with the same name is replaced; with false, the comm is added
		/// next to any entry of that name.
		/// </summary>
		public virtual void AddToTemp(ICommBase comm, bool remove, ICommContext context)
		{
			if (remove && Temporary.Contains(comm.Name))
			{
				Temporary.Remove(comm.Name);
			}
			Temporary.Add(comm);
		}

		/// <summary>
		/// Defaults itself is only read, so a reset can be repeated any number of times.
		/// </summary>
		public virtual void ResetData(ICommContext context)
		{
			//keep track of stuff in case somebodies holding it.
			List<ICommBase> cbs = new List<ICommBase>(DataCopy);
			DataCopy.ClearAll();
			foreach (ICommBase comm in cbs)
			{
				//I think we just want all temporary data stuff to go in temporary container once initialized...
				AddToTemp(comm, false, context);
			}
			foreach (ICommBase duplicate in this.Defaults)
			{
				duplicate.Duplicate(duplicate.Name, DataCopy, GetRecorder(context), context);
			}
		}

		/// <summary>
		/// Sources are indexed by name, so if two sources share a name the later one wins, and
		/// copies with no matching source are skipped. Editable document comms are updated through
		/// UpdateFromEditor. Anything else has its whole State overwritten. Every matched source
		/// that is a document comm then gets PostChanges.
		/// </summary>
		public void ApplyData(ICommContext context)
		{
			Dictionary<string, ICommBase> duplicateLUT = new Dictionary<string, ICommBase>();
			foreach (ICommBase cb in SearchManager.Instance.PathSearch(DataPath, context))
			{
				duplicateLUT[cb.Name] = cb;
			}
			foreach (ICommBase cb in DataCopy)
			{
				if (duplicateLUT.ContainsKey(cb.Name))
				{
					IDocumentComm sourceDocComm = duplicateLUT[cb.Name] as IDocumentComm;
					if ((cb as IDocumentComm != null) && sourceDocComm != null && sourceDocComm.EditorHandlingHint != Containers.EditorHandlingHintType.CopyFromStr)
					{
						IDocumentComm copyDocComm = cb as IDocumentComm;
						sourceDocComm.UpdateFromEditor(copyDocComm, GetRecorder(context), context);
					}
					else
					{
						duplicateLUT[cb.Name].State = cb.State;
					}
					if (duplicateLUT[cb.Name] is IDocumentComm)
					{
						((IDocumentComm)duplicateLUT[cb.Name]).PostChanges(context);
					}
				}
			}
		}

		/// <summary>
		/// An empty TransformersPath leaves Transforms empty after the clear.
		/// </summary>
		public void LoadTransformers(ICommContext context)
		{
			//perform duplication
			Transforms.ClearAll();
			if(!String.IsNullOrEmpty(TransformersPath))
			{
				foreach (ICommBase comm in SearchManager.Instance.PathSearch(TransformersPath, context))
				{
					comm.Duplicate(comm.Name, Transforms, GetRecorder(context), context);
				}
			}
		}

		/// <summary>
		/// Drops the old copies that ResetData moved into Temporary.
		/// </summary>
		public void CleanTemporary(ICommContext context)
		{
			Temporary.ClearAll();
		}
	}
}
