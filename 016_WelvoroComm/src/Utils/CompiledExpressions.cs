/*
 * Static registry, guarded by a lock, that maps expression text to evaluator delegates taking a
 * name-to-value dictionary. Both registration and lookup trim the text, and matching is ordinal,
 * so it is case-sensitive.
 */
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Holds C# evaluators keyed by the trimmed expression text they implement.
    /// </summary>
    public static class CompiledExpressions
    {
        public static void Register(string expression,
            Func<IDictionary<string, object>, object> evaluate)
        {
            lock (s_lock)
            {
                // Registering the same trimmed text again replaces the earlier evaluator. A null
                // expression throws on Trim.
                s_evaluators[expression.Trim()] = evaluate;
            }
        }

        public static bool TryGet(string expression,
            out Func<IDictionary<string, object>, object> evaluate)
        {
            evaluate = null;
            // A null lookup returns false with evaluate set to null instead of throwing.
            if (expression == null)
            {
                return false;
            }
            lock (s_lock)
            {
                return s_evaluators.TryGetValue(expression.Trim(), out evaluate);
            }
        }

        private static readonly Dictionary<string,
            Func<IDictionary<string, object>, object>> s_evaluators =
            new Dictionary<string, Func<IDictionary<string, object>, object>>(
                StringComparer.Ordinal);
        /// <summary>
        /// One lock guards the dictionary, because Dictionary does not support concurrent writers.
        /// </summary>
        private static readonly object s_lock = new object();
    }
}
