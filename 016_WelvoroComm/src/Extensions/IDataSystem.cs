/*
 * Central store keyed by group and name, split into families: string data items, comm items,
 * reference items, searchable documents, localization entries, dependencies and attention map
 * entries. Most methods take a DataSystemTypes to tell kinds of data apart; data items and comm
 * items also have overloads without it. Removal works at two levels, a single item or a whole
 * group. Dependency methods come in raw and typed forms, the typed ones limited to IDocumentComm
 * types, and dependency groups come back as IDataDependencyContainer.
 */
using System.Collections.Generic;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface IDataSystem : ISpecSystem {

		/// <summary>
		/// Reads the items under a path for a data type and returns them as one string.
		/// </summary>
		string GetDataItems(string path, DataSystemTypes type, ICommContext context);
    string GetDataItems(string path, ICommContext context);
    /// <summary>
    /// Stores string data under a group and name, optionally tagged with a type.
    /// </summary>
    void AddDataItem(string group, string name, string data, DataSystemTypes type, ICommContext context);
    void AddDataItem(string group, string name, string data, ICommContext context);
		// use this method to remove a specific instance of an attention item (must pass exact match)
		void RemoveDataItem(string group, string name, string value, ICommContext context);
    // use this method to remove all attention items in the name group
		void RemoveDataItem(string group, string name, DataSystemTypes type, ICommContext context);
		// use this method to remove every single object in the group
    void RemoveDataGroup(string group, DataSystemTypes type, ICommContext context);


    /// <summary>
    /// Comm items hold documents rather than strings, keyed by group and id when added and by group
    /// and name when read.
    /// </summary>
    void AddCommItem(string group, string id, IDocumentComm data, ICommContext context);
    void AddCommItem(string group, string id, IDocumentComm data, DataSystemTypes type, ICommContext context);
    IDocumentComm GetCommItem(string group, string name, ICommContext context);
    IDocumentComm GetCommItem(string group, string name, DataSystemTypes type, ICommContext context);
    void RemoveCommItem(string group, string name, DataSystemTypes type, ICommContext context);
    void RemoveCommGroup(string group, DataSystemTypes type, ICommContext context);

    /// <summary>
    /// Reference items follow the comm item pattern, but every method takes a DataSystemTypes.
    /// </summary>
    void AddReferenceItem(string group, string id, IDocumentComm data, DataSystemTypes type, ICommContext context);
    IDocumentComm GetReferenceItem(string group, string name, DataSystemTypes type, ICommContext context);
    void RemoveReferenceItem(string group, string name, DataSystemTypes type, ICommContext context);
    void RemoveReferenceGroup(string group, DataSystemTypes type, ICommContext context);

    void AddSearchableItem(IDocumentComm guid, ICommContext context);

    /// <summary>
    /// Localization entries are keyed by the raw text, its source location (path, file, method,
    /// line number) and a locale; Add stores the translation that Get returns.
    /// </summary>
    void AddLocalizationItem(string rawitem, string path, string file, string method, int lineNo, string locale, string translatedItem, ICommContext context);
    string GetLocalizationItem(string rawitem, string path, string file, string method, int lineNo, string locale, ICommContext context);
    /// <summary>
    /// These overloads add an isField flag to the same parameters.
    /// </summary>
    void AddLocalizationItem(string rawitem, bool isField, string path, string file, string method, int lineNo, string locale, string translatedItem, ICommContext context);
    string GetLocalizationItem(string rawitem, bool isField, string path, string file, string method, int lineNo, string locale, ICommContext context);

    /// <summary>
    /// Registers a dependency under a group and name; the generic overload takes a typed document.
    /// </summary>
    void AddDependency(string group, string name, IDocumentComm doc, ICommContext context);
    void AddDependency<T>(string group, string name, T doc, ICommContext context) where T : IDocumentComm;
    void RemoveDependency(string group, string name, ICommContext context);

    void RefreshDependencies(string group, string name, ICommContext context);
    void RefreshAllDependencies(ICommContext context);
    /// <summary>
    /// Raw and typed lookups of the dependencies under a group and name.
    /// </summary>
    List<IDataDependencyComm> GetDependenciesRaw(string group, string name, ICommContext context);
    List<IDataDependencyComm<T>> GetDependencies<T>(string group, string name, ICommContext context) where T : IDocumentComm;
    IDataDependencyContainer<T> GetDependencyGroup<T>(string group, ICommContext context) where T : IDocumentComm;
    IDataDependencyContainer GetDependencyGroupRaw(string group, ICommContext context);

    /// <summary>
    /// Attention map entries link a group and name to a path; lookups return a document.
    /// </summary>
    void AddAttentionMapIem(string group, string name, string path, ICommContext context);
    IDocumentComm GetAttentionMapIem(string group, string name, ICommContext context);
  }
}
