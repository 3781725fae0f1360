/*
 * Models a filter expression as a tree. A leaf compares LeftId, with Prefix in front, to RightId
 * through a comparison operator; a Not node holds one child named LeftExpression; And and Or nodes
 * hold both LeftExpression and RightExpression. Setting Operator creates the children that
 * operator needs. Reading ExpressionText or SqlText renders the tree recursively, and the SQL form
 * quotes the identifier through the database provider and doubles single quotes. Writing
 * ExpressionText clears the node and rebuilds it with parseExpression, which scans characters,
 * turns bare tokens into id, operator and value, and recurses into each top-level bracket group.
 * Rendering and parsing share getOperatorAsText and getOperatorFromText.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// a data expression: either a leaf comparing an id with a value,
    /// or a node with an operator and a bracketed left and right
    /// sub expression.
    /// </summary>
    [Serializable]
    public class ExpressionComm : ContainerComm, IExpressionComm
    {
        protected OperatorType m_operatorType;
        protected String m_leftId;
        protected String m_rightId;
        protected String m_prefix;
        
        [StateProperty(FieldTypes.String50)]
        public virtual OperatorType Operator
        {
            get { return m_operatorType; }
            set 
            { 
                m_operatorType = value;
                if (m_operatorType == OperatorType.None)
                {
                    // None changes nothing else, and any children that already exist stay in
                    // place.
                    return;
                }
                
                // Not keeps only a left child: one is created if missing, and any right child is
                // removed. Comparison operators match neither branch and leave the children as
                // they are.
                if (getUnaryOperators().Contains(m_operatorType))
                {
                    // create left child
                    if (!Contains("LeftExpression"))
                    {
                        // Children are created through the factory with this node's full type, so
                        // a subclass builds children of its own kind. Each child copies the
                        // current Prefix, and later Prefix changes are not passed on to it.
                        IExpressionComm child = (IExpressionComm ) CommFactory.GetComm(FullType);
                        child.Name = "LeftExpression";
                        child.Operator = OperatorType.None;
                        child.Prefix = Prefix;
                        child.ClearAll();
                        Add(child);
                    }
                    if (Contains("RightExpression"))
                    {
                        Remove("RightExpression");
                    }
                } 
                else if (m_operatorType == OperatorType.Or || m_operatorType == OperatorType.And)
                {
                    // create left and right childs
                    if (!Contains("LeftExpression"))
                    {
                        IExpressionComm child = (IExpressionComm)CommFactory.GetComm(FullType);
                        child.Name = "LeftExpression";
                        child.Operator = OperatorType.None;
                        child.Prefix = Prefix;
                        child.ClearAll();
                        Add(child);
                    }
                    if (!Contains("RightExpression"))
                    {
                        IExpressionComm child = (IExpressionComm)CommFactory.GetComm(FullType);
                        child.Name = "RightExpression";
                        child.Operator = OperatorType.None;
                        child.Prefix = Prefix;
                        child.ClearAll();
                        Add(child);
                    }
                }
            }
        }
        
        [StateProperty(FieldTypes.String50)]
        public virtual String Prefix
        {
            get { return m_prefix; }
            set { m_prefix = value; }
        }

        /// <summary>
        /// The table the expression's ids refer to; a plain expression names none.
        /// </summary>
        public virtual String TableName
        {
            get { return null; }
            set { }
        }

        [StateProperty(FieldTypes.String255)]        
        public virtual String LeftId
        {
            get { return m_leftId; }
            set { m_leftId = value; }
        }

        [StateProperty(FieldTypes.String255)]
        public virtual String RightId
        {
            get { return m_rightId; }
            set { m_rightId = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual String ExpressionText
        {
            get { return render(false); }
            set 
            {
                // Setting the text first clears the children and the operator, so parsing starts
                // from an empty node.
                ClearAll();
                Operator = OperatorType.None;
                parseExpression(this, value);
            }
        }

        public virtual String SqlText
        {
            get { return render(true); }
        }

        protected virtual String render(bool sql)
        {
            // A node with no children renders as a leaf. Otherwise each child renders itself
            // through the same property the caller used, SqlText or ExpressionText.
            IExpressionComm left = (IExpressionComm)this["LeftExpression"];
            IExpressionComm right = (IExpressionComm)this["RightExpression"];
            if (left == null && right == null)
            {
                // A leaf without a LeftId or an operator renders as the literal 1; this is the
                // case for the empty children that the Operator setter creates.
                if (LeftId == null || LeftId.Length == 0 || Operator == OperatorType.None)
                {
                    return "1";
                }
                else
                {
                    // A null RightId becomes the text NULL and is then quoted like any other
                    // value, giving for example Name = 'NULL'.
                    String valueAsString = (String)encodeNull(RightId);
                    // One pair of surrounding quotes is stripped before quoting again: 'abc' gives
                    // abc, so it renders as id = 'abc'. A value shorter than two characters is kept as it is.
                    if (valueAsString.Length > 1 && valueAsString[0] == '\'')
                    {
                        valueAsString = valueAsString.Substring(1, valueAsString.Length - 2);
                    }
                    valueAsString = encodeText(valueAsString);
                    // Prefix goes in front of the id, and a null Prefix adds nothing; Prefix "t."
                    // with LeftId "Name" gives t.Name.
                    String id = Prefix + (String)encodeNull(LeftId);
                    if (sql)
                    {
                        id = DatabaseManager.Instance.Provider.QuoteIdentifier(id);
                        // In SQL mode a value such as it's becomes 'it''s'.
                        valueAsString = valueAsString.Replace("'", "''");
                    }
                    return id + " " + getOperatorAsText(Operator) + " '" + valueAsString + "'";
                }
            }
            else
            {
                if (right == null)
                {
                    // A single child renders as a prefix operator, as in Not ( Name = 'abc' ).
                    return getOperatorAsText(Operator) + " ( " + (sql ? left.SqlText : left.ExpressionText) + " )";
                }
                else
                {
                    // Two children render as ( left ) And ( right ), with each side bracketed so
                    // that the parser can recurse into it.
                    return "( " + (sql ? left.SqlText :left.ExpressionText) + " ) " + getOperatorAsText(Operator) + " ( " + (sql ? right.SqlText : right.ExpressionText) + " )";

                }
            }
        }

        /// <summary>
        /// Test returns null, and the update methods below return false for any input; subclasses
        /// can override them.
        /// </summary>
        public virtual object Test(ICommBase source, ICommBase comm)
        {
            return null;
        }

        public virtual bool UpdateComms(List<ICommBase> comms)
        {
            return false;
        }

        public virtual bool UpdateComm(ICommBase comm)
        {
            return false;
        }

        protected virtual void parseExpression(IExpressionComm expParent, String expression)
        {
            // Example: Name = 'abc' yields the tokens Name, = and 'abc' at depths 0, 1 and 2,
            // which become LeftId, Operator and RightId.
            expression = expression.Trim();
            // state tracking vars
            int parenthesisCounterCurrent = -1; // track brackets, to know when to recurse, is current work load an expression, or only argument
            int parenthesisCounterInner = 0; // track brackets nested in expression; should be 0 when working on literal data
            int depth = 0; // track what level an item is being cached
            int tokenStart = -1; // track argument to builtin function start, to allow parsing literal
            bool quoteTracker = false;
            // track whether in quotation or not. if in quotation, whitespaces shuold be treated as literal, not
            // as seperator/whitespace parsing tokens.
            String expr = expression;
            for (int i = 0; i < expr.Length; ++i)
            {
                char chr = expr[i];
                bool processToken = false;
                switch (chr)
                {
                    case '(':
                        {
                            // Only the outermost bracket is tracked by position; brackets inside
                            // it are just counted so that the matching close can be found.
                            if (parenthesisCounterCurrent == -1)
                            {
                                parenthesisCounterCurrent = i;
                            }
                            else
                            {
                                ++parenthesisCounterInner;
                            }
                            break;
                        }
                    case ')':
                        {
                            if (parenthesisCounterInner > 0)
                            {
                                --parenthesisCounterInner;
                            }
                            else
                            {
                                // A bracket group fills the child that its operator already made,
                                // or else becomes a fresh child of the same type: the left child
                                // when it comes first, and the right child after an operator.
                                String childName = depth == 0 ? "LeftExpression" : "RightExpression";
                                // depth is 0 before any token, so a leading group becomes the left
                                // child. After an And or Or at depth 1, the operator setter has
                                // already made RightExpression, and depth 2 selects it.
                                IExpressionComm leftExpression = (IExpressionComm)expParent[childName];
                                if (leftExpression == null)
                                {
                                    // A new child is made from expParent.Duplicate and then
                                    // emptied and reset to no operator before it is parsed into.
                                    leftExpression = (IExpressionComm)expParent.Duplicate(childName);
                                    leftExpression.ClearAll();
                                    leftExpression.Operator = OperatorType.None;
                                    expParent.Add(childName, leftExpression);
                                }
                                // A token still open when the group closes, one written against
                                // the bracket with no space between, is processed in the same
                                // step.
                                if (tokenStart != -1)
                                {
                                    processToken = true;
                                }
                                // The length covers the bracket contents up to the last
                                // character before ')'.
                                parseExpression(leftExpression, expression.Substring(parenthesisCounterCurrent + 1, i - parenthesisCounterCurrent - 1));
                                parenthesisCounterCurrent = -1;
                                // A completed group counts as one position, like a token, so an
                                // operator that follows it is read at depth 1.
                                ++depth;
                                quoteTracker = false;
                            }

                            break;
                        }
                    default:
                        {
                            if (parenthesisCounterInner == 0)
                            {
                                // Outside any bracket group, the first non-space character starts
                                // a token; spaces between tokens are skipped here.
                                if (parenthesisCounterCurrent == -1 && tokenStart == -1)
                                {
                                    if (chr != ' ')
                                    {
                                        tokenStart = i;
                                        // A token that starts on the last character, such as a
                                        // one-character value at the end, is processed at once.
                                        if (i == (expression.Length - 1))
                                        {
                                            processToken = true;
                                        }
                                        // literal strings require parsing up to the end of the string quotation mark.
                                        if (chr == '\'')
                                        {
                                            quoteTracker = true;
                                        }
                                    }
                                }
                                else if (parenthesisCounterCurrent == -1)
                                {
                                    if (chr == '\'')
                                    {
                                        // Each quote toggles the literal state, so spaces between
                                        // a pair of quotes stay inside the token.
                                        quoteTracker = !quoteTracker;
                                    }
                                    // stop processing tokens when encountering a whitespace
                                    // end expression or a quotation mark, and if still inside a literal,
                                    // do not break out.
                                    if ((!quoteTracker && chr == ' ') || i == (expression.Length - 1))
                                    {
                                        processToken = true;
                                    }
                                }
                            }
                            break;
                        }
                }
                if (processToken)
                {
                    // process bracketless tokens, as literal values
                    String token = expression.Substring(tokenStart, i - tokenStart + (chr == ' ' ? 0 : 1));
                    List<OperatorType> unaryOperators = getUnaryOperators();
                    switch (depth)
                    {
                        case 0:
                            {
                                // At depth 0 a unary operator word sets the operator and resets
                                // depth to -1, which the increment below turns into 0, so the
                                // bracket group after Not fills LeftExpression. Any other token is
                                // taken as LeftId.
                                if (unaryOperators.Contains(getOperatorFromText(token)))
                                {
                                    // This sets the operator on expParent, and the same holds for
                                    // LeftId and RightId.
                                    expParent.Operator = getOperatorFromText(token);
                                    depth = -1;
                                }
                                else
                                {
                                    expParent.LeftId = token;
                                }
                                break;
                            }
                        case 1:
                            {
                                // An unrecognized word at this point sets the operator to None.
                                if (!unaryOperators.Contains(expParent.Operator))
                                {
                                    expParent.Operator = getOperatorFromText(token);
                                }
                                else
                                {
                                    expParent.LeftId = token;
                                }
                                break;
                            }
                        default:
                            {
                                // Every token from depth 2 on is written to RightId, so with extra
                                // tokens the last one wins.
                                expParent.RightId = token;
                                break;
                            }
                    }
                    ++depth;
                    tokenStart = -1;
                    quoteTracker = false;
                }
            }            
        }

        protected virtual object encodeNull(object value)
        {
            if (value == null)
            {
                return "NULL";
            }
            return value;
        }

        /// <summary>
        /// render calls this on every value and it returns its input unchanged, so a subclass can
        /// escape values here.
        /// </summary>
        protected virtual String encodeText(String text)
        {
            return text;
        }

        protected virtual String getOperatorAsText(OperatorType type)
        {
            switch (type)
            {
                case OperatorType.Or:
                    return "Or";
                case OperatorType.And:
                    return "And";
                case OperatorType.Not:
                    return "Not";
                case OperatorType.Equals:
                    return "=";
                case OperatorType.GreaterThan:
                    return ">";
                case OperatorType.LessThan:
                    return "<";
                case OperatorType.GreaterEqual:
                    return ">=";
                case OperatorType.LessEqual:
                    return "<=";
            }
            // Any operator without a case here, None included, renders as the word None.
            return "None";
        }

        protected virtual List<OperatorType> getUnaryOperators()
        {
            // Both the Operator setter and the parser consult this list, so an override changes
            // child creation and parsing together.
            return new List<OperatorType>() { OperatorType.Not };
        }

        protected virtual OperatorType getOperatorFromText(String type)
        {
            // Text is trimmed before matching, and the matching is case-sensitive: "and" gives
            // None, not And.
            switch (type.Trim())
            {
                case "Or":
                    return OperatorType.Or;
                case "And":
                    return OperatorType.And;
                case "Not":
                    return OperatorType.Not;
                case "=":
                    return OperatorType.Equals;
                case ">":
                    return OperatorType.GreaterThan;
                case "<":
                    return OperatorType.LessThan;
                case ">=":
                    return OperatorType.GreaterEqual;
                case "<=":
                    return OperatorType.LessEqual;
                default:
                    return OperatorType.None;
            }
        }

        protected override void setPropertyValue(PropertyInfo info, object value)
        {
            // Operator values given as strings are mapped through getOperatorFromText, so ">="
            // becomes GreaterEqual and unknown text becomes None. Setting the property runs the
            // Operator setter, which builds the children.
            if (info.PropertyType == typeof(OperatorType))
            {
                if (value is String)
                {
                    info.SetValue(this, getOperatorFromText((String)value), null);
                }
                else
                {
                    info.SetValue(this, value, null);
                }
            }
            else 
            {
                base.setPropertyValue(info, value);
            }
        }
    }
}
