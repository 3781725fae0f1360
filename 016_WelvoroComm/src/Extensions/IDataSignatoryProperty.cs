/*
 * Property that links a local value to one at RemoteDataPath, flagged as an atom, an atom list or
 * value-only. Each side can be read as a comm object, a raw object or a string, giving matching
 * Local and Remote pairs.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  public interface IDataSignatoryProperty : IPropertyContainerComm {
    string RemoteDataPath { get; set; }
    bool IsAtom { get; set; }
    bool IsAtomList { get; set; }
    bool IsValueOnlyProperty { get; set; }

    void InitializeData(ICommContext context);
    List<String> GetLocalPathNames(ICommContext context);

    // Values
    ICommBase GetLocalObject(ICommContext context);
    ICommBase GetRemoteObject(ICommContext context);

    object GetLocalValue(ICommContext context);
    object GetRemoteValue(ICommContext context);

    string GetLocalValueAsString(ICommContext context);
    string GetRemoteValueAsString(ICommContext context);

    /// <summary>
    /// Setters mirror the getters, with object and string forms for each side.
    /// </summary>
    void SetLocalValue(object value, ICommContext context);
    void SetRemoteValue(object value, ICommContext context);

    void SetLocalValueAsString(string value, ICommContext context);
    void SetRemoteValueAsString(string value, ICommContext context);
  }
}
