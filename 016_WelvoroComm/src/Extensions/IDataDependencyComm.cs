/*
 * Document that tracks a data source: polling and notification frequencies, last-verified and
 * last-updated times, a status and listening flags. Changes are raised through the
 * OnDataDependencyChange event, whose DataDependencyChangeNotify signature matches
 * HandleDataChange, so one dependency's handler can be subscribed to another's event. Dependencies
 * are attached by name, created from a document under a group, detached by document, refreshed or
 * updated.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System;

namespace Welvoro.Comm.Extensions {
  public interface IDataDependencyComm : IDocumentComm {
    int DependencyPollingFrequency { get; set; }
    int DependencyNotificationFrequency { get; set; }
    DateTime DependencyLastVerified { get; set; }
    DateTime DependencyLastUpdated { get; set; }
    DataDependencyStatus DependencyStatus { get; set; }
    DataDependencyListeningType DependencyListeningType { get; set; }
    string DependencyListeningCustomPropertyCollection { get; set; }
    bool IsTightConnection { get; set; }
    string ChannelName { get; set; }

    event DataDependencyChangeNotify OnDataDependencyChange;

    void HandleDataChange(IDataDependencyComm sender, DataChangeDependencyArgs args);
    void AttachDependency(string name, IDataDependencyComm deps, ICommContext context);
    void CreateDependencyAndAttachRaw(string group, IDocumentComm doc, ICommContext context);
    void DetachDependency(IDocumentComm doc, ICommContext context);
    void RefreshDependency<T>(ICommContext context);
    void Update(ICommContext context);
  }

  /// <summary>
  /// Typed variant: CreateDependencyAndAttach takes a T, where CreateDependencyAndAttachRaw takes
  /// any IDocumentComm.
  /// </summary>
  public interface IDataDependencyComm<T>
     : IDataDependencyComm
     where T : IDocumentComm {
    void CreateDependencyAndAttach(string group, T doc, ICommContext context);
  }
}
