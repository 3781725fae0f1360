using System;
using System.Collections.Generic;

using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Extensions
{
	public interface IApplicationAttentionSystem : ISpecSystem
	{
		List<T> GetAttentionDocuments<T>( ApplicationAttentionType type, IStateApplierTest test,
			bool resolve, ICommContext context ) where T : IDocumentComm;
		void AddAttentionDocuments<T>( ApplicationAttentionType type, IStateApplierTest test,
			List<T> docs, ICommContext context ) where T : IDocumentComm;
		void RefreshDocuments<T>( ApplicationAttentionType type,
			IStateApplierTest test, ICommContext context ) where T : IDocumentComm;
	}

	/// <summary>
	/// Stores named data items in a tree of containers addressed by dot-separated paths.
	/// </summary>
	public class ApplicationAttentionSystem :
		PluginableSystem, IApplicationAttentionSystem
	{
		public override void InitializeSystem( ICommContext context )
		{
			base.InitializeSystem( context );
		}

		public override void Play( ICommContext context )
		{
		}
		public override void CloseSystem( ICommContext context )
		{
			base.CloseSystem( context );
		}

		public override void HandleCommandEvent( ICommBase sender, CommandEventArgs args )
		{
			base.HandleCommandEvent( sender, args );
		}

		/// <summary>
		/// Add a data item under the given group.
		/// </summary>
        /// <param name="group">
        /// The dot delimited name of the group in which to store the inputted data item.
        /// </param>
		/// <param name="name">The name of the data item.</param>
		/// <param name="data">The string value to store for the data item.</param>
		/// <param name="context">The context in which this call is made.</param>
		public virtual void AddDataItem( string group, string name, string data, ICommContext context )
		{
			// Creates any missing groups along the path, so an item under "a.b" builds "a" and
			// "a.b" first.
			IContainerComm container = GetChildPath( group, true, context );
			// Always appends, so the same name added twice gives two entries; GetDataItems removes
			// duplicate values when reading.
			container.Add( new StringComm() { Name = name, Value = data } );
		}

		/// <summary>
		/// Adds a Comm object inside a new container named by id under the given group.
		/// </summary>
		/// <param name="group">The dot-delimited group in which to add the item.</param>
		/// <param name="id">The name of the container that holds the item.</param>
        /// <param name="data">The Comm object to add.</param>
        /// <param name="context">The context in which this call is made.</param>
		public virtual void AddCommItem( string group, string id, ICommBase data, ICommContext context )
		{
			IContainerComm groupCont = GetChildPath( group, true, context );
			// Wrapping each item in its own container lets GetCommItem find it by the path
			// group.id.
			SimpleContainerComm newItemContainer = new SimpleContainerComm() { Name = id };
			groupCont.Add( newItemContainer );
			newItemContainer.Add( data );
		}

		public virtual ICommBase GetCommItem( string group, string name, ICommContext context )
		{
			// Passing true creates the group.name path if it is missing, so a lookup of an absent
			// item leaves empty containers behind and returns null.
			IContainerComm nameCont = GetChildPath( group + "." + name, true, context );
			if( nameCont.Count > 0 ) {
				// Returns only the first child, matching the single item that AddCommItem places
				// in each wrapper.
				return (nameCont[0]);
			}
			return null;
		}
		/// <summary>
		/// Return the distinct data items stored under the given path as a comma-delimited
		/// list of strings.
		/// </summary>
		/// <param name="path">The dot-delimited path of the data item grouping to return.</param>
		/// <param name="context">The context in which this call is made.</param>
		public virtual string GetDataItems( string path, ICommContext context )
		{
			// Passes false so a read never creates groups; a missing path gives an empty string.
			IContainerComm cont = GetChildPath( path, false, context );
			if( cont != null ) {
				List<string> objNames = new List<string>();
				// Only StringComm children count, so items added through AddCommItem are left out.
				foreach( StringComm item in cont.GetCommChildren<StringComm>( false ) ) {
					// Uses first-seen order; values "x", "y", "x" give "x,y".
					if( !objNames.Contains( item.Value ) ) {
						objNames.Add( item.Value );
					}
				}
				return (StringUtilities.JoinByComma( objNames ));
			}
			return string.Empty;
		}

		/// <summary>
		/// Returns the container that represents the dot-delimited path specified.
		/// </summary>
		/// <param name="group">The dot-delimited path of the container.</param>
		/// <param name="createIfNotExist">
		/// Whether missing containers along the path are created.
		/// </param>
		/// <param name="context">The context in which this call is made.</param>
		/// <returns>
		/// The container at the specified path, or null if the path does not exist
		/// and createIfNotExist is false.
		/// </returns>
		public virtual IContainerComm GetChildPath( string group, bool createIfNotExist, ICommContext context )
		{
			// "a.b.c" splits into the segments a, b and c, which are walked from this system's
			// root.
			List<string> subGroups = StringUtilities.SplitByString( group, "." );
			IContainerComm nameCont = this;
			foreach( string name in subGroups ) {
				if( !nameCont.Contains( name ) ) {
					if( !createIfNotExist ) {
						return null;
					}
					SimpleContainerComm newItemContainer = new SimpleContainerComm();
					newItemContainer.Name = name;
					nameCont.Add( newItemContainer );
				} else if( !(nameCont[name] is IContainerComm) ) {
					break;
				}
				// This cast relies on the two checks above: the child either was just created as a
				// container or was found to be one.
				nameCont = (IContainerComm)nameCont[name];
			}
			return nameCont;
		}

		public List<T> GetAttentionDocuments<T>( ApplicationAttentionType type, IStateApplierTest test,
			bool resolve, ICommContext context ) where T : IDocumentComm
		{
			List<T> docs = new List<T>();
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
			return docs;
		}

		public void AddAttentionDocuments<T>( ApplicationAttentionType type, IStateApplierTest test,
			List<T> docs, ICommContext context ) where T : IDocumentComm
		{
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
		}
		public void RefreshDocuments<T>( ApplicationAttentionType type,
			IStateApplierTest test, ICommContext context ) where T : IDocumentComm
		{
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
		}
	}
}
