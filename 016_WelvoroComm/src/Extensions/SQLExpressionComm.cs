/*
 * Expression node that turns a tree of SQL expressions into comm state. A leaf Equals expression
 * writes a one-entry StateMap from column name to right-hand value, and a non-leaf node passes
 * each comm down to its left and right sub-expressions. A null left identifier becomes the text
 * NULL, and text is passed through without encoding.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class SQLExpressionComm : ExpressionComm, ISQLExpressionComm
    {
        private string m_tableName;
        private bool m_isDatabaseField;

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsDatabaseField
        {
            get { return m_isDatabaseField; }
            set { m_isDatabaseField = value; }
        }

        [StateProperty(FieldTypes.String50)]
        public override string TableName
        {
            get
            { return m_tableName; }
            set
            { m_tableName = value; }
        }

        public override bool UpdateComms(List<ICommBase> comms)
        {
            bool valueChanged = false;
            foreach (ICommBase comm in comms)
            {
                // The |= operator evaluates every UpdateComm call, so all comms are updated even
                // after one reports a change.
                valueChanged |= UpdateComm(comm);
            }
            return valueChanged;
        }

        public override bool UpdateComm(ICommBase comm)
        {
            bool valueChanged = false;
            ISQLExpressionComm leftExp = (ISQLExpressionComm)this["LeftExpression"];
            ISQLExpressionComm rightExp = (ISQLExpressionComm)this["RightExpression"];
            if (leftExp == null && rightExp == null)
            {
                // Example: Prefix t. and LeftId Id with RightId 5 yield the map {t.Id: 5}; a null
                // LeftId gives t.NULL instead.
                string name = this.Prefix + (string)encodeNull(LeftId);
                // A leaf with any other operator leaves the comm unchanged and reports false.
                if (this.Operator == OperatorType.Equals)
                {
                    Dictionary<string, object> newMap = new Dictionary<string, object>();
                    newMap.Add(name, RightId);
                    comm.StateMap = newMap;
                    valueChanged = true;
                }
            }
            else
            {
                if (leftExp != null)
                {
                    valueChanged |= leftExp.UpdateComm(comm);
                }
                // When both sides exist, the right side updates after the left.
                if (rightExp != null)
                {
                    valueChanged |= rightExp.UpdateComm(comm);
                }
            }
            return valueChanged;
        }

        protected override object encodeNull(object value)
        {
            object retVal = value;
            if (value == null)
            {
                retVal = "NULL";
            }
            return retVal;
        }

        protected override string encodeText(string text)
        {
            return text;
        }
    }
}
