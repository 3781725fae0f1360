/*
 * Handler type for IDataDependencyComm.OnDataDependencyChange, receiving the changed dependency
 * and its change arguments.
 */
namespace Welvoro.Comm.Extensions {
  public delegate void DataDependencyChangeNotify(IDataDependencyComm depends, DataChangeDependencyArgs args);
}
