/*
 * Cloneable comparison expression: an operator joining left and right ids, with a prefix, text,
 * table name and read-only SqlText. Test evaluates it on a source and target, and UpdateComms and
 * UpdateComm each return a bool.
 */
using Welvoro.Comm.Base;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  public interface IExpressionComm : IContainerComm, ICloneable {
    OperatorType Operator { get; set; }
    string Prefix { get; set; }
    string LeftId { get; set; }
    string RightId { get; set; }
    string ExpressionText { get; set; }
    string SqlText { get; }
    string TableName { get; set; }

    object Test(ICommBase source, ICommBase target);

    bool UpdateComms(List<ICommBase> comms);
    bool UpdateComm(ICommBase comm);
  }
}
