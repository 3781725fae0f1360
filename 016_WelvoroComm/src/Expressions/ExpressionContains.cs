/*
 * Tests whether the left value contains the right one: a substring test for two strings, a
 * membership test for a collection on the left, and an all-items test when both are collections.
 */
using System.Collections;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionContains : ExpressionOp
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets "Has"
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return "Has"; }
        }
        public override object Execute(ICommContext context)
        {
            object left = Left.Execute(context);
            object right = Right.Execute(context);
            // string.Contains compares ordinally and returns true for an empty right string.
            if (left is string && right is string)
            {
                return ((string)left).Contains((string)right);
            }
            else if (left is IEnumerable && !(left is string))
            {
                if (right is IEnumerable && !(right is string))
                {
                    // Every right item must be found: left [1,2,3] with right [2,3] gives true,
                    // right [2,4] stops at 4 and gives false, and an empty right gives true.
                    foreach (object item in (IEnumerable)right)
                    {
                        if (!HasItem((IEnumerable)left, item))
                        {
                            return false;
                        }
                    }
                    return true;
                }
                return HasItem((IEnumerable)left, right);
            }
            else
            {
                return base.Execute(context);
            }           
        }

        private static bool HasItem(IEnumerable items, object value)
        {
            foreach (object item in items)
            {
                // object.Equals also compares boxed types, so an int 2 and a long 2 do not match.
                if (Equals(item, value))
                {
                    return true;
                }
            }
            return false;
        }


    }
}
