/*
 * Property container pairing a local and a remote data path; it yields the remote container, lists
 * local path names and initializes data under a prefix.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  public interface IDataSignatoryGroup : IPropertyContainerComm {
    string LocalDataPath { get; set; }
    string RemoteDataPath { get; set; }

    IPropertyContainerComm GetRemoteContainer(ICommContext context);
    List<String> GetLocalPathNames(ICommContext context);
    void InitializeData(string prefix, ICommContext context);

  }
}
