/*
 * Keeps an ordered list of child comms alongside a case-insensitive name map, and resolves names,
 * numeric positions and dotted paths such as "Group.3.Value" to descendants for lookups, property
 * reads and property writes. Every add ends in Add(itemComm, insertAt), which checks a busy flag
 * and CanAddObject, picks a unique name, records the child in the map, the list and m_allNames,
 * reparents it, subscribes to its renames and raises AddChild. Remove reverses these steps and
 * raises RemoveChild. Saving writes children as nested state between container markers, and
 * loading rebuilds or updates them from the "Comms" list of dictionaries. Merge, copy and
 * duplicate walk the children by name, and subclasses hook in through the protected virtual
 * methods.
 */
using System;
using System.IO;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Reflection;
using System.Text.RegularExpressions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using FirebirdSql.Data.FirebirdClient;

namespace Welvoro.Comm.Base
{
	public abstract class ContainerComm : CommBase,
		IContainerComm

	{
		#region Members
		
		/// <summary>
		/// Children in display and save order; positional indexing, enumeration and state output
		/// all follow this list.
		/// </summary>
		protected List<ICommBase> m_dataList;
		/// <summary>
		/// Same children keyed by name, compared with OrdinalIgnoreCase, so "Pipe 1" and "PIPE 1"
		/// are one key; onChildPropertyChanged keeps it in step when a child is renamed.
		/// </summary>
		protected Dictionary<string, ICommBase> m_dataMap;

		/// <summary>
		/// Guards the writes to m_locallyLocked made by Add and Remove.
		/// </summary>
		private object		m_localLock;
		
		/// <summary>
		/// Names held back by ReserveName; ClearAll seeds m_allNames from this list.
		/// </summary>
		protected List<string>	m_reservedNames;
		/// <summary>
		/// Names handed out to children, scanned by GetNextAvailableName for the highest trailing
		/// index; unlike the map, List.Contains compares case-sensitively.
		/// </summary>
		protected List<string>	m_allNames;

		protected bool			m_isContainerNotDB;

		/// <summary>
		/// Lets numeric path segments past the end call getAutoGeneratedObject until the index
		/// exists or the hook returns null.
		/// </summary>
		protected bool			m_canCreateChildAutomatically;
		protected bool m_disableSearchingAnyContents;

		/// <summary>
		/// True only while an Add or Remove body is running, so handlers or overrides re-entering
		/// during that window are refused.
		/// </summary>
		public bool AddingIsDisabled
		{
			get{ return m_locallyLocked; }
		}

		bool 					m_locallyLocked;
		protected string		m_dbOnlyFields;

		/// <summary>
		/// Cached count of all descendants, filled by GetTotalNumberChildren; Add and Remove do not
		/// change it.
		/// </summary>
		protected long m_totalNumChildren;
		/// <summary>
		/// Set while this container owns the progress level it pushed in getChildState, so the same
		/// container pushes at most one level per save.
		/// </summary>
		protected bool m_isMainReporter;

		#endregion Members

		#region Properties
		
		[System.ComponentModel.Category("Container"),
		 System.ComponentModel.Description("Path to object on disk.")]
		public virtual string Path
		{
			// Built by prepending each ancestor's name while walking up Parent, e.g. root "App",
			// child "Data", this "Pipe 1" gives "/App/Data/Pipe 1".
			get
			{
				string path = string.Empty;
				for( ICommBase currComm = this; 
					(currComm != null); currComm = currComm.Parent )
				{
					path = ( "/" + currComm.Name + path );
				}
				return path;
			}
		}

		[Browsable( false )]
		public virtual long TotalChildren
		{
			// A cached value of zero counts as "not yet computed", so an empty container recounts
			// on every read, while a non-zero count is kept until GetTotalNumberChildren runs
			// again.
			get
			{
				if( m_totalNumChildren == 0 )
					GetTotalNumberChildren( CurrentContext );

				return m_totalNumChildren;
			}
		}

		[Browsable( false )]
		public virtual List<ICommBase> Children
		{
			// Returns a copy, so callers can add or remove children while looping over the result.
			get{ return new List<ICommBase>( m_dataList ); }
		}
		
		[System.ComponentModel.Category("Container"),
		 System.ComponentModel.Description("Disable Searching Any Contents."),
		 StateProperty( FieldTypes.Boolean )]
		public virtual bool DisableSearchingAnyContents
		{
			get{ return m_disableSearchingAnyContents; }
			set { m_disableSearchingAnyContents = value; }
		}
		
		[System.ComponentModel.Category("Container"),
		 System.ComponentModel.Description("Skip database storage."),
		 StateProperty( FieldTypes.Boolean )]
		public virtual bool ContainerNotStoredInDB
		{
			get{ return m_isContainerNotDB; }
			set { m_isContainerNotDB = value; }
		}
		
		[System.ComponentModel.Category("Container"),
		 System.ComponentModel.Description(""),
		 StateProperty( FieldTypes.Boolean )]
		public virtual bool CanCreateChildAutomatically
		{
			get{ return m_canCreateChildAutomatically; }
			set { m_canCreateChildAutomatically = value; }
		}

		[System.ComponentModel.Category("Container"),
		 System.ComponentModel.Description(""),
		 StateProperty( FieldTypes.Text )]
		public virtual string DatabaseOnlyFields
		{
			get{ return m_dbOnlyFields; }
			set { m_dbOnlyFields = value; }
		}
		
		[System.ComponentModel.Category("Container"),
		 System.ComponentModel.Description("Number of children.")]
		public virtual int Count
		{
			get{ return m_dataList.Count; }
		}
		
		public virtual ICommBase this[int index]
		{
			get
			{
				// Out-of-range positions give null rather than an exception, which the string
				// indexer and path lookups rely on.
				if( index < 0 || index >= m_dataList.Count )
					return null;
				return m_dataList[ index ];
			}
			set
			{
				// Replacing detaches the old child and then inserts the new one at the same
				// position; an index outside the list does nothing.
				if( index >= 0 && index < m_dataList.Count )
				{
					ICommBase oldComm = m_dataList[ index ];
					
					oldComm.RemoveFromParent();
					if( m_dataMap.ContainsKey( oldComm.Name ) )
						Remove( oldComm.Name );
					
					Add( value, index );
				}
			}
		}

		public virtual ICommBase this[string index]
		{
			get
			{
				// A direct key wins over every other reading, so a child literally named "2" is
				// found before position 2 is tried.
				if( m_dataMap.ContainsKey( index ) )
					return m_dataMap[ index ];

				int i;
				// A dotted path resolves its first segment here and hands the rest to the child
				// container's own indexer, e.g. "Group.3" finds child "Group" and then its child
				// at position 3.
				if( index.Contains( "." ) )
				{
					string current = index.Substring( 0, index.IndexOf( '.' ) );
					if( m_dataMap.ContainsKey( current ) )
					{
						ICommBase child = m_dataMap[ current ];
						if( child is IContainerComm )
						{
							string rest = index.Substring( index.IndexOf( '.' ) + 1 );
							return (child as IContainerComm)[ rest ];
						}
					}
					else if( int.TryParse( current, out i ) )
					{
						if( this[ i ] != null && this[ i ] is IContainerComm )
						{
							string rest = index.Substring( index.IndexOf( '.' ) + 1 );
							return (this[i] as IContainerComm)[ rest ];
						}
					}
				}
				else if( int.TryParse( index, out i ) )
				{
					if( this[ i ] != null )
						return this[ i ];
				}

				// Everything unresolved ends in this hook, which returns null unless a subclass
				// overrides it.
				return getWhenNullAccessAttemptToStringIndexer( index );
			}
			set
			{
				// Setting by name first removes any child under that key, which frees the name so
				// Add can keep it unchanged.
				if( m_dataMap.ContainsKey( index ) )
				{
					Remove( m_dataMap[ index ].Name );
				}
				Add( index, value );
			}
		}
		#endregion Properties

		#region Events

		public event AddChildHandler AddChild;
		public event RemoveChildHandler RemoveChild;

		#endregion Events
		#region General Methods

		/// <summary>
		/// Registers the container's own property names in the "Common" and "Admin" groups
		/// inherited from the base class.
		/// </summary>
		protected ContainerComm()
		{
			m_dataList		  = new List<ICommBase>();
			m_dataMap		   = new Dictionary<string, ICommBase>( StringComparer.OrdinalIgnoreCase );

			m_localLock		 = new object();

			m_reservedNames	 = new List<string>();
			m_allNames		  = new List<string>();
			
			m_propertiesInGroup[ "Common" ].AddRange( new string[]
			{
				"Path" ,
				"Type" ,
				"Description" ,
				"FullType" ,
				"Tag"
			} );
			m_propertiesInGroup[ "Admin" ].AddRange( new string[]
			{
				"ValidNameRegex" ,
				"IsClosingOut" ,

				"MatchablePropertyNames" ,

				"HasBeenDisarmed" ,

				"DisableSearchingAnyContents" ,
				"ContainerNotStoredInDB" ,
				"CanCreateChildAutomatically" ,
				"DatabaseOnlyFields"
			} );
		}
		
		#region Children


		public virtual void Add( string name, ICommBase itemComm )
		{
			// Adding a child that is already here is a no-op; a child held elsewhere is detached
			// first so it has one parent.
			if( itemComm.Parent == this )
				return;

			if( itemComm.Parent != null )
				itemComm.RemoveFromParent();

			itemComm.Name = name;
			Add( itemComm );
		}

		[LaunchableMethod("Container")]
		public virtual void ClearAll()
		{
			// Iterates a snapshot because RemoveFromParent takes the child out of m_dataList
			// during the loop.
			foreach( ICommBase comm in new List<ICommBase>( m_dataList ) )
				comm.RemoveFromParent();

			m_dataList.Clear();
			m_dataMap.Clear();

			// m_allNames starts over from the reserved names, so numbering after a clear restarts
			// above those names only.
			m_allNames = new List<string>( m_reservedNames );
		}

		public virtual void Clear<T>() where T : ICommBase
		{
			// Only direct children of type T are removed, and each goes through Remove, so locking
			// and RemoveChild events apply.
			foreach( T comm in GetCommChildren<T>( false ) )
			{
				Remove( comm );
			}
		}
		
		[LaunchableMethod("Container")]
		public virtual bool CanAddObject( ICommBase itemComm )
		{	
			// Base rule for all four Can* checks: refuse only while an add or remove is in
			// progress; subclasses narrow it.
			return ( m_locallyLocked == false );
		}
		
		[LaunchableMethod("Container")]
		public virtual bool CanRemoveChild( string name )
		{
			return ( m_locallyLocked == false );
		}
		
		[LaunchableMethod("Container")]
		public virtual bool CanRemoveChildAt( int index )
		{
			return ( m_locallyLocked == false );
		}

		[LaunchableMethod("Container")]
		public virtual bool CanRemoveObject( ICommBase itemComm )
		{
			return ( m_locallyLocked == false );
		}
		
		[LaunchableMethod("Container")]
		public virtual void Add( ICommBase itemComm )
		{
			Add( itemComm, -1 );
		}
		
		public virtual void Add( ICommBase itemComm, int insertAt )
		{
			// Rejects the add while locked, when adding the container to itself, when the child is
			// already in the list, or when CanAddObject refuses; a warning is posted if an
			// application can be found.
			if( ( ( itemComm != null ) && ( m_locallyLocked == true ) ) ||
				 ( itemComm == this ) || m_dataList.Contains( itemComm ) ||
				 ( CanAddObject( itemComm ) == false ) )
			{
				// The application receiving the warning is looked up from the nearest application
				// ancestor, then the current context for GUID comms, then the application manager
				// singleton.
				IApplicationComm app = GetCommParent<IApplicationComm>();
				if( app == null && this is IGuidComm )
				{
					app = CurrentContext.CurrentApplication;
				}
				if( app == null )
					app = Singletons.ApplicationManager.Instance.CurrentApplication;

				if( app != null )
				{
					// Show user a warning about why we are not adding object:
					string why = string.Empty;
					// The reason is picked in priority order: self-add, locked, refused by
					// CanAddObject, otherwise duplicate child.
					if( itemComm == this )
						why = "Cannot add self to self. " + Path;
					else if( m_locallyLocked == true )
						why = "Container is Locked. Cannot perform add on " + Path + ", with " + itemComm.Name;
					else if( !m_dataList.Contains(itemComm) )
						why = "Cannot perform add on " + Path + " with " + itemComm.Name;
					else
						why = "Cannot perform add on " + Path + " with " + itemComm.Name + " as child already exists.";

					( (MessageLibrary)app[ "Messages" ] ).AddWarning( "Cannot Add", why, app.Session.CurrentContext );
				}
				return;
			}

			// The flag goes up before any list or map change and comes down before handlers run,
			// so AddChild handlers may add more children.
			lock( m_localLock )
			{
				m_locallyLocked = true;
			}

			// An unnamed child gets a fresh name from ResetName; a named one is detached from any
			// previous parent before it joins.
			if( string.IsNullOrEmpty( itemComm.Name ) )
			{
				itemComm.ResetName();
			}
			else
			{
				itemComm.RemoveFromParent();
			}

			// Collisions are resolved by numbering, e.g. adding "Pipe" when "Pipe" and "Pipe 3"
			// exist yields "Pipe 4".
			string name = GetNextAvailableName( itemComm.Name );
			if( itemComm.Name != name )
				itemComm.Name = name;

			m_dataMap[ name ] = itemComm;
			
			// A negative or too-large insertAt appends; Add(itemComm) passes -1 for exactly that.
			if( insertAt < 0 || insertAt > m_dataList.Count )
				m_dataList.Add( itemComm );
			else
				m_dataList.Insert( insertAt, itemComm );

			m_allNames.Add( itemComm.Name );

			itemComm.ForceParentAssignment( this );

			lock( m_localLock )
			{
				m_locallyLocked = false;
			}

			// Subscribing lets later renames of the child update m_dataMap and m_allNames through
			// onChildPropertyChanged.
			itemComm.PropertyChange += onChildPropertyChanged;

			if( AddChild != null )
				AddChild( itemComm );
		}
		
		[LaunchableMethod("Container")]
		public virtual void Insert( string name, int index, ICommBase itemComm )
		{
			// The name is set before Add, so a clash is still renumbered by GetNextAvailableName.
			itemComm.Name = name;
			Add( itemComm, index );
		}
		
		public virtual void Remove( ICommBase item )
		{
			// While locked or when CanRemoveChild refuses, the call does nothing and raises no
			// RemoveChild event.
			if( ( m_locallyLocked == false ) && CanRemoveChild( item.Name ) )
			{
				lock( m_localLock )
				{
					m_locallyLocked = true;
				}

				if( m_dataList.Contains( item ) )
					m_dataList.Remove( item );
				
				if( m_dataMap.ContainsKey( item.Name ) )
					m_dataMap.Remove( item.Name );

				m_allNames.Remove( item.Name );

				// The parent is cleared and the rename subscription dropped, so later renames of
				// the detached item no longer touch this map.
				item.ForceParentAssignment( null );
				item.PropertyChange -= onChildPropertyChanged;

				lock( m_localLock )
				{
					m_locallyLocked = false;
				}

				if( RemoveChild != null )
					RemoveChild( item );

				item = null;
			}
		}

        public override void CloseOut(ICommContext context)
        {
			// Children are closed out first, from a snapshot list, and then the container itself
			// through the base class.
			foreach( ICommBase item in GetCommChildren<ICommBase>( false ) )
			{
				item.CloseOut( context );
			}

			base.CloseOut( context );
		}

		protected override void closeOut(ICommContext context)
		{		
			base.closeOut( context );
		}

		[LaunchableMethod("Container")]
		public virtual void Remove( string name )
		{
			// Uses the string indexer, so dotted paths and numeric positions also pick which child
			// to remove.
			ICommBase comm = this[ name ];
			if( comm != null )
				Remove( comm );
		}
		
		protected virtual ICommBase getWhenNullAccessAttemptToStringIndexer( string index )
		{
			return null;
		}
		
		[LaunchableMethod("Container")]
		public virtual bool Contains( string name )
		{
			// Unlike the indexer, a dotted path needs its first segment to be an exact key; e.g.
			// "A.B.C" checks that "A" is a container and then asks it about "B.C".
			if( m_dataMap.ContainsKey( name ) )
				return true;

			int i;
			if( name.Contains( "." ) )
			{
				string[] names = name.Split( '.' );
				return ( m_dataMap.ContainsKey( names[ 0 ] ) &&
						 this[ names[ 0 ] ] is IContainerComm &&
						 ( this[ names[ 0 ] ]as IContainerComm ).Contains(
							string.Join( ".", names.Slice( 1, names.Length ) ) ) );
			}
			else if( int.TryParse( name, out i ) )
			{
				if( this[ i ] != null )
					return true;
			}

			return m_dataMap.ContainsKey( name );
		}
		
		[LaunchableMethod("Container")]
		public virtual int GetChildIndex( string name )
		{
			// A name that is not a direct key gives 0, the same value as the first child's
			// position.
			if( m_dataMap.ContainsKey( name ) )
			{
				ICommBase comm = this[ name ];
				return m_dataList.IndexOf( comm );
			}
			else
			{
				return 0;
			}
		}
		
		[LaunchableMethod("File")]
		public virtual void LoadCommAsChild( string filename, bool skipTopNode,
											ICommContext context )
		{
			LoadCommAsChild( filename, skipTopNode, false, context );
		}
		
		[LaunchableMethod("File")]
		public virtual void LoadCommAsChild( string filename, bool skipTopNode,
												bool overwrite, ICommContext context )
		{
			// Reads a comm from disk; with skipTopNode and a container result, its children are
			// taken over instead of the loaded node itself.
			ICommBase loadedComm = CommFactory.LoadCommFromDisk( filename, context );
			if( skipTopNode && ( loadedComm is IContainerComm ) )
			{
				// Copies the loaded children first because adding them reparents them out of the
				// loaded container's list.
				foreach( ICommBase childComm in new List<ICommBase>(
											loadedComm.AsContainer.Children ) )
				{
											
					// With overwrite, the name indexer replaces any same-named child; otherwise
					// Add renumbers clashes.
					if( overwrite == true )
						this[ childComm.Name ] = childComm;
					else
						Add( childComm );
				}
			}
			else
			{
				if( overwrite == true )
					this[ loadedComm.Name ] = loadedComm;
				else
					Add( loadedComm );
			}

			Invalidate();
		}

		[LaunchableMethod("Container")]
		public bool ReserveName( string name )
		{
			// Fails when the name is already reserved or already a child key; the map check
			// ignores case, the reserved list does not.
			if( m_reservedNames.Contains( name ) ||
				 m_dataMap.ContainsKey( name ) )
			{
				return false;
			}

			m_reservedNames.Add( name );
			return true;
		}

		[LaunchableMethod("Container")]
		public void UnreserveName( string name )
		{
			if( m_reservedNames.Contains( name ) )
			{
				m_reservedNames.Remove( name );
			}
		}
		
		[LaunchableMethod("Container")]
		public void ApplyReserved( string name, ICommBase child )
		{
			// Assigns the reserved name to the child without adding it; the caller still has to
			// add it.
			m_reservedNames.Remove( name );
			child.Name = name;
		}

		[LaunchableMethod("Container")]
		public virtual string GetNextAvailableName( string name )
		{
			// Bail if no existing name was give
			if( string.IsNullOrEmpty( name ) == false &&
				!m_allNames.Contains( name ) && !m_dataMap.ContainsKey( name ) )
				return name;

			// An empty name takes its base from getCommonName().
			if( string.IsNullOrEmpty( name ) == true )
				name = getCommonName();

			int nextIndex = 1;
			
			string modname = name.Trim();
			// A trailing whitespace-and-number is stripped to find the base, e.g. "Pipe 2" becomes
			// "Pipe"; "Pipe2" has no whitespace and stays whole.
			Regex regexAlreadyNamed = new Regex("^(.+)\\s+(\\d+)$");
			if( regexAlreadyNamed.IsMatch( name ) )
			{
				modname = regexAlreadyNamed.Match( name ).Groups[1].Captures[0].Value.Trim();
			}
			
			// Bases containing parentheses or a dot skip the scan of existing indexes.
			if( modname.IndexOf( ')' ) < 0 && modname.IndexOf( '(' ) < 0 &&
				modname.IndexOf( '.' ) < 0 )
			{
				// Scans all handed-out names for "<base> <n>" and sets the next index to one above
				// the largest, e.g. "Pipe 1" and "Pipe 3" give 4.
				Regex existingIndexed = new Regex( "^" + Regex.Escape( modname ) + "\\s+(\\d+)$" );
			
				foreach( string existingname in m_allNames )
				{
					if( existingIndexed.IsMatch( existingname ) )
					{
						int existingindex = 
							int.Parse( existingIndexed.Match( existingname ).Groups[1].Captures[0].Value );
						
						if( existingindex >= nextIndex )
							nextIndex = existingindex + 1;
					}
				}
			}

			string restuls = string.Format( "{0} {1}", modname.Trim(),
									nextIndex );
			// The final loop only steps past keys in the map, e.g. when "Pipe 1" and "Pipe 2" are
			// taken and no indexed names were scanned, 1 and 2 are skipped and "Pipe 3" is
			// returned.
			while( m_dataMap.ContainsKey( restuls ) )
			{
				restuls = string.Format( "{0} {1}", modname.Trim(),
										( ++nextIndex ) );
			}

			return restuls;
		}

		[LaunchableMethod("Container")]
		public virtual string GetNextAvailableName( string name, string objtype )
		{
			// Bail if no existing name was give
			if( !string.IsNullOrEmpty( name ) && !m_allNames.Contains( name ) )
				return name;

			if( string.IsNullOrEmpty( name ) == true )
				name = getCommonName();

			int nextIndex = 1;
			
			string modname = name.Trim();
			Regex regexAlreadyNamed = new Regex("^(.+)\\s+(\\d+)$");
			if( regexAlreadyNamed.IsMatch( name ) )
			{
				modname = regexAlreadyNamed.Match( name ).Groups[1].Captures[0].Value.Trim();
			}
			
			if( modname.IndexOf( ')' ) < 0 && modname.IndexOf( '(' ) < 0 &&
				modname.IndexOf( '.' ) < 0 )
			{
				Regex existingIndexed = new Regex( "^" + Regex.Escape( modname ) + "\\s+(\\d+)$" );
			
				foreach( string existingname in m_allNames )
				{
					if( existingIndexed.IsMatch( existingname ) )
					{
						int existingindex = 
							int.Parse( existingIndexed.Match( existingname ).Groups[1].Captures[0].Value );
						
						if( existingindex >= nextIndex )
							nextIndex = existingindex + 1;
					}
				}
			}

			string restuls = string.Format( "{0} {1}", modname.Trim(),
									nextIndex );
			while( m_dataMap.ContainsKey( restuls ) )
			{
				restuls = string.Format( "{0} {1}", modname.Trim(),
										( ++nextIndex ) );
			}

			return restuls;
		}

		public virtual long GetTotalNumberChildren( ICommContext context )
		{
			// Counts direct children, then adds each child container's own recursive total, e.g.
			// two children where one holds three leaves gives 2 + 3 = 5; every container visited
			// stores its own total in its cache.
			m_totalNumChildren = m_dataList.Count;
			for( int loop = 0; loop < m_dataList.Count; loop++ )
			{
				if( m_dataList[ loop ] is IContainerComm )
				{
					IContainerComm cont = m_dataList[ loop ] as IContainerComm;

					m_totalNumChildren += cont.GetTotalNumberChildren( context );
				}
			}
			return m_totalNumChildren;
		}

		public virtual void UpdateProgress( IReporter reporter, long start,
											long value, long length, ICommContext context )
		{
			// The fraction value / length is mapped through NumericUtilities.Interpolate onto the
			// range from start to reporter.PercentEnd; a length of zero raises no exception,
			// because double division gives infinity or NaN.
			reporter.PercentValue = (long)NumericUtilities.Interpolate( 
						( (double)value / (double)length ), 0.0, 1.0, 
						(double)start, reporter.PercentEnd );
		}

		#endregion Children

		#region State Management
		
		protected override void getChildStateXML( StateBuilder builder, 
							List<object> dataItems, IReporter reporter, ICommContext context )
		{
			// Wraps the data-item dictionaries in one container block, loading each into the
			// builder before writing it.
			builder.DoContainerBegin( context );

			foreach( Dictionary<string, object> dict in dataItems )
			{
				builder.SetCurrentStateFromDictionary( dict, context );
				
				getStateXMLFromDictionary( builder, reporter, context );
			}

			builder.DoContainerEnd( context );
		}


		protected override void getChildState( StateBuilder builder, StateTypes types,
											IReporter reporter, ICommContext context )
		{
			// Only a container not already owning a level, and whose reporter allows it, pushes a
			// level sized at twice the descendant count, matching the two Increment calls made
			// around each child.
			if( reporter != null && m_isMainReporter == false &&
				reporter.CanPushLevel() == true )
			{
				m_isMainReporter = true;
				reporter.PushNumChildren( GetTotalNumberChildren( context ) * 2 );
			}

			base.getChildState( builder, types, reporter, context );

			// An empty container writes no container markers, but still pops the level it pushed.
			if( m_dataList.Count == 0 )
			{
				if( reporter != null && m_isMainReporter == true )
				{
					m_isMainReporter = false;
					reporter.PopLevel();
				}
				return;
			}
			
			builder.DoContainerBegin( context );

			foreach( ICommBase storeComm in m_dataList )
			{
				if( reporter != null )
					reporter.Increment();

				// Children are saved with a null reporter, so only this container's reporter
				// records progress.
				storeComm.GetState( builder, types, null, context );

				if( reporter != null )
					reporter.Increment();
			}

			builder.DoContainerEnd( context );

			if( reporter != null && m_isMainReporter == true )
			{
				m_isMainReporter = false;
				reporter.PopLevel();
			}
		}
		
		public virtual List<T> GetCommChildrenByNameValue<T>( string byName, 
												object byVal, bool recurse ) where T : ICommBase
		{
			List<T> comms = new List<T>();
			// Filters the untyped search result down to entries assignable to T.
			foreach( ICommBase current in GetCommChildrenByNameValue( byName, byVal, recurse ) )
				if( current is T )
					comms.Add( (T)current );

			return comms;
		}
		
		public virtual List<ICommBase> GetCommChildrenByNameValue( string byName, 
												object byVal, bool recurse )
		{
			List<ICommBase> comms = new List<ICommBase>();
			foreach( ICommBase current in m_dataList )
			{
				// With recurse, a child container is searched but not tested itself; only
				// non-containers, or every child when not recursing, are compared.
				if( recurse && current is IContainerComm )
				{
					comms.AddRange( ((IContainerComm)current).GetCommChildrenByNameValue(
															byName, byVal, true ) );
				}
				else
				{
					PropertyInfo property = PropertyLookup.GetPropertyCached(
														current.GetType(), byName );
					// Compares through object.Equals on boxed values, so an int property of 5 does
					// not match a byVal of 5.0.
					if( property != null && property.CanRead == true &&
						object.Equals( property.GetValue( current, null ), byVal ) )
					{
						comms.Add( current );
					}
				}
			}

			return comms;
		}
		
		public virtual List<T> GetCommChildrenByNamesValues<T>( List<string> byNames,
												List<object> byVals, bool recurse ) where T : ICommBase
		{
			List<T> comms = new List<T>();
			foreach( ICommBase current in GetCommChildrenByNamesValues( byNames, byVals, recurse ) )
				if( current is T )
					comms.Add( (T)current );

			return comms;
		}
		
		public virtual List<ICommBase> GetCommChildrenByNamesValues( List<string> byNames,
												List<object> byVals, bool recurse )
		{
			List<ICommBase> comms = new List<ICommBase>();
			foreach( ICommBase current in m_dataList )
			{
				if( recurse && current is IContainerComm )
				{
					comms.AddRange( (current as IContainerComm).GetCommChildrenByNamesValues(
															byNames, byVals, true ) );
				}
				else
				{
					bool match = false;
					// A child is kept unless some named property exists, is readable and differs
					// from its value; names with no readable property on that type do not exclude
					// it.
					for( int loop = 0; loop < byNames.Count; loop++ )
					{
						PropertyInfo property = PropertyLookup.GetPropertyCached(
														current.GetType(), byNames[ loop ] );
						if( property != null && property.CanRead == true &&
							!object.Equals( property.GetValue( current, null ), byVals[ loop ] ) )
						{
							match = true;
							break;
						}
					}

					if( match == false )
						comms.Add( current );
				}
			}

			return comms;
		}

		public virtual List<ICommBase> GetCommChildrenByType( string ofType, bool recurse )
		{
			List<ICommBase> comms = new List<ICommBase>();
			foreach( ICommBase current in m_dataList )
			{
				// Matches by CommFactory.IsOfType, the short type name or the full type name;
				// containers are both tested and descended, so results list each parent before its
				// descendants.
				if( CommFactory.IsOfType( current.GetType(), ofType ) ||
					current.GetType().Name == ofType ||
					current.GetType().FullName == ofType )
				{
					comms.Add( current );
				}
				if( recurse && current is IContainerComm )
				{
					comms.AddRange( (current as IContainerComm).GetCommChildrenByType( ofType, true ) );
				}
			}

			return comms;
		}
		public virtual List<T> GetCommChildContainers<T>() where T : IContainerComm
		{
			List<T> comms = new List<T>();
			// Descends only through containers of type T, so a T nested inside a non-T container
			// is not reached.
			foreach( T comm in GetCommChildren<T>( false ) )
			{
				comms.Add( comm );
				comms.AddRange( comm.GetCommChildContainers<T>() );
			}

			return comms;
		}

		public virtual List<T> GetCommChildren<T>( bool recurse = false ) where T : ICommBase
		{
			List<T> comms = new List<T>();
			// Depth-first pre-order: each matching child is listed before its matching
			// descendants.
			foreach( ICommBase current in m_dataList )
			{
				if( current is T )
				{
					comms.Add( (T)current );
				}
				if( recurse == true && current is IContainerComm )
				{
					comms.AddRange( ( (IContainerComm)current ).GetCommChildren<T>( true ) );
				}
			}

			return comms;
		}

		public List<T> GetCommChildrenByName<T>( string name, bool recurse ) where T : ICommBase
		{
			return getCommChildrenByName<T>( name, recurse, false );
		}

		protected virtual List<T> getCommChildrenByName<T>( string name, bool recurse,
															bool stopOnFirst ) where T : ICommBase
		{
			List<T> comms = new List<T>();
			foreach( ICommBase current in m_dataList )
			{
				if( recurse && current is IContainerComm )
				{
					comms.AddRange( ( current as IContainerComm ).GetCommChildren<T>( true ) );
				}
				if( stopOnFirst == true && comms.Count > 0 )
					return comms;

				// Requires the exact runtime type T, so subclasses of T with the same name are not
				// matched.
				if( current.GetType() == typeof(T) && current.Name == name )
				{
					comms.Add( (T)current );
				}
			}

			return comms;
		}

		public T GetCommChildByName<T>( string name, bool recurse ) where T : ICommBase
		{
			List<T> comms = getCommChildrenByName<T>( name, recurse, true );
			// Returns a child only when exactly one entry is found; no match or several give
			// default(T).
			if( comms != null && comms.Count == 1 )
				return comms[ 0 ];
			
			return default(T);
		}

		[LaunchableMethod("Container")]
		public List<ICommBase> Splice( string splice )
		{
			return SearchManager.Instance.SpliceContainer( this, splice );
		}

		protected virtual ICommBase getNewComm( string name, string fulltype )
		{
			// The base version builds the new child from fulltype alone.
			return CommFactory.GetComm( fulltype );
		}

		protected override void setChildStateMaps( StateBuilder builder,
							List<object> children, IReporter reporter, ICommContext context )
		{
			// A child dictionary whose "Name" already exists updates that child in place; one with
			// a "FullType" creates a new child; entries with neither are skipped.
			foreach( Dictionary<string,object> childdict in children )
			{
				if( childdict.ContainsKey( "Name" ) &&
					m_dataMap.ContainsKey( (string)childdict[ "Name" ] ) )
				{
					StateBuilder childbuilder = new StateBuilder();
					builder.InitiateStateAsDictionary( new Dictionary<string, object>(), context );

					m_dataMap[ (string)childdict[ "Name" ] ].SetStateMap( childbuilder, childdict,
																		reporter, context );

					childbuilder.Retire( context );
				}
				else if( childdict.ContainsKey( "FullType" ) )
				{
					string name = childdict.ContainsKey( "Name" ) ? (string)childdict[ "Name" ] : string.Empty;

					ICommBase newchild = getNewComm( name, (string)childdict[ "FullType" ] );

					// When GuidComm.HasGuid reports the GUID as already known, the entry is
					// blanked before the state is applied to the new child.
					if( newchild is IGuidComm && childdict.ContainsKey( "GUID" ) &&
						GuidComm.HasGuid( (string)childdict[ "GUID" ] ) )
					{childdict[ "GUID" ] = "";}

					if( newchild != null )
					{
						// The new child is added before its state is applied, so it already has
						// its parent and final name while loading.
						if( string.IsNullOrEmpty( name ) )
							Add( newchild );
						else
							Add( name, newchild );

						StateBuilder childbuilder = new StateBuilder();

						newchild.SetStateMap( childbuilder, childdict, reporter, context );
						childbuilder.Retire( context );
					}
				}
			}
		}

		protected override void setState( StateBuilder builder,
										IReporter reporter, ICommContext context )
		{
			// The container's own properties load first; the "Comms" list of child dictionaries is
			// applied afterwards.
			base.setState( builder, reporter, context );

			Dictionary<string,object> dict = builder.GetStateAsDictionary( context );
			if( dict.ContainsKey( "Comms" ) )
			{
				List<object> children = (List<object>)( dict[ "Comms" ] );
				setChildStateMaps( builder, children, reporter, context );
			}
		}

		protected override void setStateMap( StateBuilder builder,
			Dictionary<string,object> stateMap, IReporter reporter, ICommContext context )
		{
			base.setStateMap( builder, stateMap, reporter, context );
			
			if( stateMap.ContainsKey( "Comms" ) )
			{
				List<object> children = (List<object>)( stateMap[ "Comms" ] );
				setChildStateMaps( builder, children, reporter, context );
			}
		}

		#endregion State Management
		#region Properties

		public virtual void SetFieldValue<T>( string name, T value )
		{
			SetPropertyOrAtomValue( name, value );
		}

		public virtual T GetFieldValue<T>( string name )
		{
			// No conversion is attempted: a missing value or one of another type gives default(T),
			// e.g. a stored int 3 read as double gives 0.0.
			object o = GetPropertyOrAtomValue( name, false );
			if( o == null )
				return default(T);

			if( o is T )
				return (T)o;

			return default(T);
		}

		public virtual double GetQuantityValue( string name, string units )
		{
			// Uses a property value when there is one, parsed from its text with double.Parse if
			// not already a double, which throws on non-numeric text; otherwise a DoubleComm child
			// converted to units; otherwise 0.0.
			if( GetProperty( name ) != null )
			{
				object o = GetProperty( name );
				if( o is double )
					return (double)o;
				
				return double.Parse( o.ToString() );
			}
			else if( this.Contains( name ) && this[ name ] is DoubleComm )
			{
				return ( (DoubleComm)this[ name ] ).GetValueInUnits( units );
			}

			return 0.0d;
		}
		
		public virtual List<object> GetPropertyValues( List<string> properties,
														ICommContext context )
		{
			List<object> values = new List<object>();

			foreach( string s in properties )
			{
				values.Add( GetPropertyOrAtomValue( s ) );
			}

			return values;
		}

		public virtual List<Type> GetPropertyTypes( List<string> properties,
													ICommContext context )
		{
			List<Type> types = new List<Type>();

			foreach( string s in properties )
			{
				types.Add( GetPropertyType( s, context ) );
			}

			return types;
		}

		public virtual Type GetPropertyType( string property, ICommContext context )
		{
			Type t;
			IAtomComm atom = null;
			GetPropertyOrAtomValue( property, false, out t, out atom );
			return t;
		}

		public override bool IsPropertyAnAtom( string name )
		{
			// Goes through the string indexer, so dotted paths and positions are honoured.
			return this[ name ] is IAtomComm;	
		}

		public override object GetPropertyOrAtomValue( string name,
												bool asString,
												out Type type, out IAtomComm atom )
		{
			if( name.IndexOf( '.' ) >= 0 )
			{
				// Tries the first segment as written, with spaces removed, then after
				// ExpandedSpaces, before trying it as a position.
				string[] names = name.Split( '.' );
				if( names.Length > 1 )
				{
					string subname = string.Join( ".", names.Slice( 1, names.Length ) );

					string current = names[0].Replace( " ", "" );

					if( m_dataMap.ContainsKey( names[0] ) )
						return this[ names[0] ].GetPropertyOrAtomValue( subname, asString, out type, out atom );
					else if( m_dataMap.ContainsKey( current ) )
						return this[ current ].GetPropertyOrAtomValue( subname, asString, out type, out atom );
					else if( m_dataMap.ContainsKey( current.ExpandedSpaces() ) )
						return this[ current.ExpandedSpaces() ].
							GetPropertyOrAtomValue( subname, asString, out type, out atom );

					int i;
					if( int.TryParse( names[ 0 ], out i ) )
					{
						// For a position past the end, the auto-create hook is called until the
						// position exists or the hook returns null; the base hook returns null, so
						// it runs once.
						if( Count <= i && CanCreateChildAutomatically == true )
						{
							do {

							} while( Count <= i && getAutoGeneratedObject( CurrentContext ) != null );
						}

						if( this[ i ] != null )
							return this[ i ].GetPropertyOrAtomValue( subname, asString, out type, out atom );
					}
				}
				// A path none of the children resolve is passed whole to the base class.
				return base.GetPropertyOrAtomValue( name, asString, out type, out atom );
			}

			if( m_dataMap.ContainsKey( name ) ||
				m_dataMap.ContainsKey( name.Replace( " ", "" ) ) ||
				m_dataMap.ContainsKey( name.ExpandedSpaces() ) )
			{
				// Settles on whichever spelling of the name is actually a key.
				if( !m_dataMap.ContainsKey( name ) )
				{
					name = m_dataMap.ContainsKey( name.Replace( " ", "" ) ) ?
						name.Replace( " ", "" ) :
						name.ExpandedSpaces();
				}
				if( this[ name ] is IAtomComm ||
					this[ name ] is IAtomList )
				{
					ICommBase current = this[ name ];
					if( current is IAtomComm )
					{
						atom = (IAtomComm)current;

						// An atom whose RawValue is null falls through to the reflection lookup
						// and then to the base class.
						if( ( (IAtomComm)current ).RawValue != null ) 
						{
							type = ( (IAtomComm)current ).RawValue.GetType();
							
							if( asString == true )
								return ( (IAtomComm)current ).ValueAsString();

							return ( (IAtomComm)current ).RawValue;
						}
					}
					else if( ( (IAtomList)current ).RawValues != null )
					{
						type = ( (IAtomList)current ).RawValues.GetType();
						// atom stays null here unless the list child is also an IAtomComm.
						atom = current as IAtomComm;

						if( asString == true )
							return ( (IAtomList)current ).RawValues.ConvertObjectToString();

						return ( (IAtomList)current ).RawValues;
					}
				}
			}
			
			// Properties typed as atoms or atom lists are unwrapped through reflection; any other
			// property kind is left to the base class.
			PropertyInfo property = PropertyLookup.GetPropertyCached( this.GetType(), name );
			if( property != null && property.CanRead == true )
			{
				Type outtype = property.PropertyType;
				if( CommFactory.IsOfType( outtype, "IAtomComm" ) )
				{
					atom = (IAtomComm)property.GetValue( this, null );
					if( atom != null )
					{
						IAtomComm a = (IAtomComm)property.GetValue( this, null );
						if( a != null )
						{
							type = a.GetType();
							if( asString == true )
								return StringUtilities.ConvertObjectToString(
													a.RawValue );
							
							return a.RawValue;
						}
					}
				}
				else if( CommFactory.IsOfType( outtype, "IAtomList" ) )
				{
					atom = null;
					type = ( (IAtomList)property.GetValue(
										this, null ) ).GetType();
	
					return ( (IAtomList)property.GetValue( this, null ) ).RawValues;
				}
			}
			
			return base.GetPropertyOrAtomValue( name, asString, out type, out atom );
		}

		public override void SetPropertyOrAtomValue( string name, object value )
		{
			// CanUpdateProperty can veto any write, including writes down dotted paths.
			if( CanUpdateProperty( name ) == false )
				return;

			// Only a name that is not itself a key and holds a dot after its first character is
			// treated as a path; only the exact first segment is tried, with no space-variant
			// spellings as in the getter.
			if( m_dataMap.ContainsKey( name ) == false && name.IndexOf( '.' ) > 0 )
			{
				string[] names = name.Split( '.' );
				if( m_dataMap.ContainsKey( names[ 0 ] ) )
				{
					this[ names[ 0 ] ].SetPropertyOrAtomValue (
										string.Join( ".", names.Slice( 1, names.Length ) ), value );
				}
				else
				{
					int i;
					if( int.TryParse( names[ 0 ], out i) )
					{
						if( Count <= i && CanCreateChildAutomatically == true )
						{
							ICommBase auto;
							do {
								auto = getAutoGeneratedObject( CurrentContext );
							} while( Count <= i && auto != null );
						}
					
						// After any auto-creation, the rest of the path is written to the child at
						// that position; a missing child leaves the call with no effect.
						ICommBase n = this[ i ];

						string endpart = string.Join ( ".", names.Slice( 1, names.Length ) );
						if( n != null )
							n.SetPropertyOrAtomValue( endpart, value );
					}
					else
					{
						base.SetPropertyOrAtomValue( name, value );
					}
				}
				return;
			}

			if( m_dataMap.ContainsKey( name ) )
			{
				if( this[ name ] is IAtomComm ||
					this[ name ] is IAtomList ||
					this[ name ] is IAtomListList )
				{
					ICommBase current = this[ name ];
					if( current is IAtomComm )
					{
						// Strings are parsed by the atom itself; any other value is assigned as
						// its raw value.
						if( value is string )
							( (IAtomComm)current ).ValueFromString( (string)value );
						else
							( (IAtomComm)current ).RawValue = value;
						
						return;
					}
					else if( current is IAtomList )
					{
						// Lists are applied element by element to the existing atoms in order; any
						// other enumerable replaces the whole raw value list.
						if( value is List<string> )
						{
							List<string> values = (List<string>)value;
							List<IAtomComm> atoms = ( (IAtomList)current ).RawAtoms;
							for( int loop = 0; loop < values.Count; loop++ )
							{
								atoms[ loop ].ValueFromString( values[ loop ] );
							}
						}
						else if( value is List<object> )
						{
							List<object> objs = (List<object>)value;
							List<IAtomComm> atoms = ( (IAtomList)current ).RawAtoms;
							for( int loop = 0; loop < objs.Count; loop++ )
							{
								atoms[ loop ].RawValue = objs[ loop ];
							}
						}
						else if( value is IEnumerable )
						{
							List<object> objs = new List<object>();
							foreach( object obj in ( (IEnumerable)value ) )
								objs.Add( obj );

							( (IAtomList)current ).RawValues = objs;
						}

						return;
					}
					else if( current is IAtomListList )
					{
						current.SetPropertyOrAtomValue( name, value );
					}
					return;
				}
			}

			
			int index;
			// A bare number addresses a child by position; after any auto-creation, only an atom
			// there receives the value, through an empty name.
			if( int.TryParse( name, out index) )
			{
				if( Count <= index && CanCreateChildAutomatically == true )
				{
					ICommBase auto;
					do {
						auto = getAutoGeneratedObject( CurrentContext );
					} while( Count <= index && auto != null );
				}
			
				if( this[ index ] is IAtomComm )
				{
					this[ index ].SetPropertyOrAtomValue( "", value );
				}
			}
			else
			{
				PropertyInfo property = PropertyLookup.GetPropertyCached( 
														this.GetType(), name );
				if( property != null && property.CanRead == true )
				{
					Type outtype = property.PropertyType;
					if( CommFactory.IsOfType( outtype, "IAtomComm" ) )
					{
						if( value is string )
						{
							( (IAtomComm)property.GetValue(
									this, null ) ).ValueFromString( (string)value );
							return;
						}
						else
						{
							// A failed raw assignment is reported to the application's message
							// library instead of propagating.
							try
							{
							( (IAtomComm)property.GetValue( this, null ) ).
								RawValue = value;
							}
							catch( Exception ex )
							{
								CurrentContext.CurrentApplication.GetMessageLibrary().
									AddException( ex, CurrentContext );
							}
						}
					}
					else if( CommFactory.IsOfType( outtype, "IAtomList" ) )
					{
						if( value is List<string> )
						{
							List<string> values = (List<string>)value;
							List<IAtomComm> atoms = ( (IAtomList)property.GetValue( this, null ) ).RawAtoms;
							for( int loop = 0; loop < values.Count; loop++ )
							{
								atoms[ loop ].ValueFromString( values[ loop ] );
							}
						}
						else if( value is List<object> )
						{
							List<object> objs = (List<object>)value;
							List<IAtomComm> atoms = ( (IAtomList)property.GetValue( this, null ) ).RawAtoms;
							for( int loop = 0; loop < objs.Count; loop++ )
							{
								atoms[ loop ].RawValue = objs[ loop ];
							}
						}
						else
						{
							( (IAtomList)property.GetValue( this, null ) ).RawValues = (List<object>)value;
						}
					}
					else
					{
						base.SetPropertyOrAtomValue( name, value );
						return;
					}
				}
				else
				{
					base.SetPropertyOrAtomValue( name, value );
				}
			}
		}

		protected virtual void onChildPropertyChanged( ICommBase obj, string name, object oldValue, object newValue )
		{
			// Only non-null Name changes matter; they keep the map and m_allNames keyed by the
			// child's current name.
			if( name != "Name" )
				return;
			
			if( newValue == null )
				return;

			string newName = (string)newValue;
			string oldName = oldValue as string;

			// The old key is dropped only when it still belongs to this child, before the new key
			// is stored.
			if( string.IsNullOrEmpty( oldName ) == false &&
				( m_dataMap.ContainsKey( oldName ) == false || m_dataMap[ oldName ] == obj ) )
			{
				m_dataMap.Remove( oldName );
				m_allNames.Remove( oldName );
			}

			// When another child already owns the new name, this child is renamed through
			// GetNextAvailableName and newName is not stored, e.g. with "Pipe 1" and "Pipe 2",
			// renaming the second to "pipe 1" yields "pipe 2".
			if( m_dataMap.ContainsKey( newName ) && m_dataMap[ newName ] != obj )
			{
				obj.Name = GetNextAvailableName( newName );
				return;
			}

			m_dataMap[ newName ] = obj;
			m_allNames.Add( newName );
		}

		#endregion Properties
		#region Actions

		public override string GetValuesString( string names, ICommContext context )
		{
			List<string> outs = new List<string>();
			// Each comma-separated name is read in string form, and the results are joined back
			// with commas in the same order.
			foreach ( string name in names.SplitByComma() )
			{
				outs.Add( (string)GetPropertyOrAtomValue( name, true ) );
			}
			return outs.JoinByComma();
		}
		
		#endregion Actions

		#region Transient

		public virtual void VirtualAddChild( string childRef, ICommContext context )
		{
			// Subclasses supporting virtual children must override this; the base always throws.
			throw new NotImplementedException("VirtualAddChild needs to be subclassed to use.");
		}

		public virtual ICommBase AddChildFromState( string state, ICommContext context )
		{
			// The state is passed by ref to CommFactory, and the new child may be renamed by Add
			// before it is returned.
			ICommBase comm = CommFactory.CreateCommFromString( ref state );
			Add( comm );
			return comm;
		}

		#endregion Transient

		#region Duplicate and merge

		protected virtual ICommBase getAutoGeneratedObject( ICommContext context )
		{
			// Returning null stops every auto-create loop in the property getters and setters.
			return null; // override in subclasses to provide auto-filled defaults
		}
		
		public override void CopyAllPropertiesTo( ICommBase other, bool recurseChildren,
							DuplicationTypes dupType, ICommContext context )
		{
			base.CopyAllPropertiesTo( other, recurseChildren, dupType, context );

			// Only children whose names also exist in other are copied; unmatched ones on either
			// side are left alone.
			if( recurseChildren )
			{
				IContainerComm otherAsCont = other.AsContainer;
				foreach( ICommBase child in m_dataList )
				{
					if( otherAsCont.Contains( child.Name ) )
					{
						child.CopyAllPropertiesTo( otherAsCont[ child.Name ],
													true, dupType, context );
					}
				}
			}

			// PostDuplicate runs whether or not children were copied.
			other.PostDuplicate( this, dupType, DuplicationStatus.AfterApplyingState,
										context.CurrentReporter, context );
		}

		public override ICommBase DuplicateDirect( IContainerComm parent,
							IContainerComm infoRec, DuplicationTypes dupType,
							Dictionary<string,object> info, ICommContext context )
		{
			IContainerComm other = (IContainerComm)base.DuplicateDirect( parent, infoRec, dupType, info, context );

			// The copy gets the AfterRecursingChildren notice once the base has duplicated it.
			other.PostDuplicate( this, dupType, DuplicationStatus.AfterRecursingChildren,
									context.CurrentReporter, context );

			return other;
		}

		[LaunchableMethod("Data")]
		public override ICommBase GetDefaultCopy( bool includeChildren,
										IContainerComm recInfo, ICommContext context )
		{
			ICommBase newcomm = base.GetDefaultCopy( includeChildren, recInfo, context );

			if( ( newcomm is IContainerComm ) && ( includeChildren == true ) )
			{
				IContainerComm newcont = (IContainerComm)newcomm;

				// Each child's default copy is placed by name through the indexer setter,
				// replacing any same-named child the base copy already holds.
				foreach( ICommBase child in Children )
				{
					newcont[ child.Name ] = child.GetDefaultCopy( true, recInfo, context );
				}
			}

			return newcomm;
		}
		
		[LaunchableMethod("Data")]
		public virtual bool HasChild( string name )
		{
			// Checks direct keys only, unlike Contains, which also resolves paths and positions.
			return m_dataMap.ContainsKey( name );
		}

		
		[LaunchableMethod("Data")]
		public override void MergeWith( ICommBase root, ICommBase comm,
										MergeTypes mergeType, List<string> excluded,
										List<string> required, IContainerComm recInfo,
										ICommContext context )
		{
			// Data flows from this container into comm: comm's children may be removed, and this
			// container's children are created in comm or merged into it by name.
			base.MergeWith( root, comm, mergeType, excluded, required, recInfo, context );

			List<string> childnamesIn = new List<string>();
			List<string> childnamesOut = new List<string>();
			List<string> childnamesExisting = new List<string>();
			List<string> childnamesRequired = new List<string>();
			List<string> childnamesBeingRemoved = new List<string>();
			bool removeAll = false;

			if( ( comm is IContainerComm ) ==  false )
				return;

			bool mergingDocumentContainers = ( ( this is IContainerOfDocuments ) && ( comm is IContainerOfDocuments ) );
			IContainerOfDocuments containerAsDocument = mergingDocumentContainers ? comm as IContainerOfDocuments : null;

			List<CBPair<string, MergeWithAction>> thingsToDo = new List<CBPair<string, MergeWithAction>>();

			IContainerComm commCont = comm.AsContainer;
			int myCount = Count;
			int theirCount = commCont.Count;

			if( mergingDocumentContainers == true )
			{
				// With RemoveAllChildren, or a target that requests it, every child of comm is
				// queued for removal and this container's children get no actions.
				if( mergeType.HasFlag( MergeTypes.RemoveAllChildren ) ||
					( mergingDocumentContainers && containerAsDocument.RemoveAllChildrenDuringMerge ) )
				{
					removeAll = true;
					foreach( IDocumentComm item in commCont )
					{
						childnamesBeingRemoved.Add( item.Name );
						thingsToDo.Add( new CBPair<string, MergeWithAction>( item.Name, MergeWithAction.Remove ) );
					}
				}
			}
			// childnamesIn holds comm's children passing the exclusion and required filters,
			// childnamesExisting its excluded ones, and childnamesOut all of them.
			foreach( ICommBase item in commCont.Children )
			{
				if( excluded.Contains( item.Name ) == false )
				{
					if( mergeType.HasFlag( MergeTypes.DoOnlyRequired ) == false ||
						required.Contains( item.Name ) )
					{
						if( mergeType.HasFlag( MergeTypes.DoOnlyRequired ) )
							childnamesRequired.Add( item.Name );

						childnamesIn.Add( item.Name );
						childnamesOut.Add( item.Name );
						continue;
					}
				}
				if( excluded.Contains( item.Name ) )
					childnamesExisting.Add( item.Name );

				childnamesOut.Add( item.Name );
			}

			childnamesBeingRemoved = childnamesBeingRemoved.RemoveDuplicates();

			if( removeAll == false )
			{
				foreach( ICommBase item in Children )
				{
					string curName = item.Name;

					bool excludedhere = childnamesExisting.Contains( curName );
					bool includedhere = childnamesIn.Contains( curName );
					bool requiredhere = required.Contains( curName );
					bool includedelsewhere = childnamesOut.Contains( curName );

					MergeWithAction action = MergeWithAction.Unknown;
					// A name present in comm but filtered out is removed, e.g. DoOnlyRequired with
					// required ["A"], both sides holding A and B, and RemoveUnmatchedChildren
					// queues B for removal.
					if( includedelsewhere &&
						mergeType.HasFlag( MergeTypes.RemoveUnmatchedChildren ) &&
						includedhere == false &&
						excludedhere == false )
					{
						childnamesBeingRemoved.Add( item.Name );
						action = MergeWithAction.Remove;
					}
					else if( mergingDocumentContainers == true && includedelsewhere == true &&
						mergeType.HasFlag( MergeTypes.RemoveUnmatchedUnderDocContainers ) == true &&
						includedhere == false && excludedhere == false )
					{
						childnamesBeingRemoved.Add( item.Name );
						action = MergeWithAction.Remove;
					}
					else if( excludedhere == true ||
							( mergeType.HasFlag( MergeTypes.DoOnlyRequired ) == true &&
							requiredhere == false ) ||
							( mergeType.HasFlag( MergeTypes.SkipDocumentContainers ) == true &&
							item is IContainerOfDocuments ) )
					{
						action = MergeWithAction.Create;
					}
					else
					{
						action = MergeWithAction.CreateOrUpdate;
					}

					if( action == MergeWithAction.Unknown )
						action = MergeWithAction.CreateOrUpdate;
					
					thingsToDo.Add( new CBPair<string, MergeWithAction>( item.Name, action ) );
				}
			}

			if( mergingDocumentContainers == true )
			{
				if( mergeType.HasFlag( MergeTypes.RemoveUnmatchedChildren ) ||
					mergeType.HasFlag( MergeTypes.RemoveUnmatched) || containerAsDocument.RemoveUnmatchedDuringMerge )
				{
					// When comm holds more children, the surplus is removed from its end, skipping
					// names already queued, e.g. five there, three here, none queued: the last two
					// go.
					int endindex = ( myCount <= theirCount) ? 
						theirCount - myCount - childnamesBeingRemoved.Count : 0;
					int endindexIncrementer = theirCount - 1;
					for( int loop = endindex; loop > 0; loop-- )
					{
						MergeWithAction action = MergeWithAction.Remove;

						for( ; endindexIncrementer >= 0 &&
							childnamesBeingRemoved.Contains(
							commCont[ endindexIncrementer ].Name ); endindexIncrementer-- ) { }

						if( endindexIncrementer < 0 )
							break;

						thingsToDo.Add( new CBPair<string, MergeWithAction>(
										commCont[ endindexIncrementer ].Name, action ) );
						endindexIncrementer--;
					}
				}
				else if( mergeType.HasFlag( MergeTypes.RemoveUnmatchedUnderDocContainers ) )
				{
					if( ( theirCount - childnamesBeingRemoved.Count ) > myCount )
					{
						int endindex = theirCount - myCount - childnamesBeingRemoved.Count;
						int endindexIncrementer = theirCount - 1;
						for( int loop = 0; loop < endindex; loop++ )
						{
							MergeWithAction action = MergeWithAction.Remove;

							for( ; endindexIncrementer >= 0 &&
								childnamesBeingRemoved.Contains(
								commCont[ endindexIncrementer ].Name ); endindexIncrementer-- ) { }

							if( endindexIncrementer < 0 )
								break;

							thingsToDo.Add( new CBPair<string, MergeWithAction>(
											commCont[ endindexIncrementer ].Name, action ) );
							endindexIncrementer--;
						}
					}
				}
			}

			// All removals run first, so the create and update pass sees comm without them.
			foreach( CBPair<string, MergeWithAction> item in thingsToDo )
			{
				ICommBase itemCommInMeasured = this[ item.First ];
				if( item.Second == MergeWithAction.Remove )
				{
					if( commCont.Contains( item.First ) )
						commCont.Remove( item.First );
				}
			}
			foreach( CBPair<string, MergeWithAction> item in thingsToDo )
			{
				ICommBase itemCommInMeasured = this[ item.First ];
				switch( item.Second )
				{
					case MergeWithAction.CreateOrUpdate:
						mergeWithChild( item.First, true, true, root, comm, mergeType,
										excluded, required, recInfo, context );
						break;
					case MergeWithAction.Create:
						mergeWithChild( item.First, true, false, root, comm, mergeType,
										excluded, required, recInfo, context );
						break;
					case MergeWithAction.Remove:
						break;
				}
			}
		}

		public virtual void PostMergeChildren( ICommBase from, DuplicationTypes dupType,
						DuplicationStatus status, IReporter reporter, ICommContext context )
		{}

		public virtual void PostMergeChild( ICommBase from, string childName,
											bool isNew, ICommContext context )
		{}

		protected virtual void mergeWithChild( string childName, bool create, bool update,
												ICommBase root, ICommBase comm,
												MergeTypes mergeType,
												List<string> excluded, List<string> required,
												IContainerComm recInfo, ICommContext context )
		{
			ICommBase commChild = comm.AsContainer[ childName ];
			ICommBase measuredComm = this[ childName ];
			bool isNew = false;
			// A child missing from comm is filled with a duplicate of this container's child,
			// stored by name, and flagged new for PostMergeChild.
			if( commChild == null && create == true )
			{
				commChild = measuredComm.Duplicate( context );
				comm.AsContainer[ childName ] = commChild;
				isNew = true;
			}
			if( commChild != null && update == true )
			{
				measuredComm.MergeWith( root, commChild, mergeType, excluded,
										required, recInfo, context );
			}
			comm.AsContainer.PostMergeChild( this, childName, isNew, context );
		}

		#endregion Duplicate and merge
		#region Diff

		protected virtual List<FieldInfoPacket> getAllSubFieldsAndType(
										string path, IContainerComm container )
		{
			return getAllSubFieldsAndType( path, string.Empty, container );
		}

		protected virtual List<FieldInfoPacket> getAllSubFieldsAndType(
										string path, string group, IContainerComm container )
		{
			List<FieldInfoPacket> fields = new List<FieldInfoPacket>();
			for( int loop = 0; loop < container.Count; loop++ )
			{
				ICommBase child = container[ loop ];
				// Recurses only into child containers not marked ContainerNotStoredInDB, joining
				// names onto path with no separator; this version collects only what the recursive
				// calls return.
				if( child is IContainerComm &&
					( (IContainerComm)child ).ContainerNotStoredInDB == false )
				{
					fields.AddRange( getAllSubFieldsAndType( path +
									child.Name, group, (IContainerComm)child ) );
				}
			}
			return fields;
		}
		
		#endregion Diff
		
		#region CodeEditor
		[LaunchableMethod("Comm Properties")]
		public virtual IAtomComm GetPropertyAtom( string property, ICommContext context )
		{
			// Tries the child under its name as written, after ExpandedSpaces, and with spaces
			// removed, before asking GetPropertyOrAtomValue for a property-backed atom.
			if( this[ property ] is IAtomComm )
				return (IAtomComm)this[ property ];
			
			if( this[ property.ExpandedSpaces() ] is IAtomComm )
				return (IAtomComm)this[ property.ExpandedSpaces() ];
				
			if( this[ property.Replace( " ", "" ) ] is IAtomComm )
				return (IAtomComm)this[ property.Replace( " ", "" ) ];

			IAtomComm atom;
			Type type;
			GetPropertyOrAtomValue( property, false, out type, out atom );
			return atom;
		}

		[LaunchableMethod("Comm Properties")]
		public virtual bool IsPropertyAnAtom( string property, ICommContext context )
		{
			bool isAtom = false;
			
			if( this[ property ] is IAtomComm )
				return true;
			
			if( this[ property.ExpandedSpaces() ] is IAtomComm )
				return true;
				
			if( this[ property.Replace( " ", "" ) ] is IAtomComm )
				return true;
			
			// Beyond atom children, a property whose type implements IAtomComm also counts.
			if( GetPropertyType( property, context ).GetInterface( "IAtomComm" ) != null )
			{
				isAtom = true;
			}
			
			return isAtom;
		}

		[LaunchableMethod("Comm Properties")]
		public virtual string GetFormattedPropertyValue( string property,
														ICommContext context )
		{
			if( IsPropertyAnAtom( property, context ) )
			{
				IAtomComm atom = GetPropertyAtom( property, context );
				if( atom != null )
					return atom.DisplayValue;
			}

			Type t = GetPropertyType( property, context );
			// Doubles use the main application's display preference when there is one, otherwise
			// seven significant digits, e.g. 3.14159265 gives "3.141593".
			if( t == typeof( Double ) )
			{
				IMainApplicationComm mainapp = context.CurrentMainApplication;
				if( mainapp != null )
				{
					return mainapp.GetPreferredDisplayString(
						(double)GetPropertyOrAtomValue( property ), "", context );
				}

				return ( (double)GetPropertyOrAtomValue( property ) ).ToString( "G7", Config.Instance.NumberProvider );
			}

			Type type;
			IAtomComm atoms;
			return (string)GetPropertyOrAtomValue(	property, true,
													out type, out atoms );
		}
		
		#endregion CodeEditor
		
		#region BindingList Member
		
		public IEnumerator<ICommBase> GetEnumerator()
		{
			// Enumerates the live list, so adding or removing children inside the loop throws;
			// loop over Children for a snapshot.
			return m_dataList.GetEnumerator();
		}
		
		#endregion
		
		#region IEnumerable Member
		
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return m_dataList.GetEnumerator();
		}
		
		#endregion
		
		#endregion General Methods
	}
	
}
