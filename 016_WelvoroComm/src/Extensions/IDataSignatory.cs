/*
 * Document bound to data at DataHolderPath that can be initialized, refreshed and applied, and
 * also checked out and committed under a timeout. Checkout hands back a new id through its out
 * parameter, and Commit takes an id string.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions {
  public interface IDataSignatory : IDocumentComm {
    String DataHolderPath { get; set; }
    DateTime SignedOutTime { get; set; }

    List<String> GetLocalPathNames(ICommContext context);
    void InitializeData(ICommContext context);
    void RefreshData(ICommContext contex);
    void ApplyData(ICommContext context);
    bool Checkout(out String newId, int timeout, ICommContext context);
    bool Commit(String newId, int timeout, ICommContext context);
  }
}
