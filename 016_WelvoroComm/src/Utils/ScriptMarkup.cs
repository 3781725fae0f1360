/*
 * Classifies text as script when it contains a delimited block anywhere or, once trimmed, begins
 * with an import or from statement; null or empty text is never script.
 */
#region USINGZ

using System;
using System.Text.RegularExpressions;

#endregion

namespace Welvoro.Comm.Utils
{ 
    public static class ScriptMarkup
    { 
        #region PROGRAMMING

        public static bool IsScript(string text)
        {
            if(string.IsNullOrEmpty(text))
            {
                return false;
            }
        
            if(s_block.IsMatch(text))
            {
                return true;
            }

            var lines = text.Trim();
            if(lines.StartsWith("import ", StringComparison.Ordinal) || lines.StartsWith("from ", StringComparison.Ordinal))
            {
                return true;
            }
            return false;
        }

        #endregion

        #region REGEX

        /// <summary>
        /// The lazy .+? with Singleline finds the shortest &lt;% ... %&gt; pair, even across line
        /// breaks, and needs at least one character inside.
        /// </summary>
        private static readonly Regex s_block = new Regex(@"\<\%.+?\%\>", RegexOptions.Compiled | RegexOptions.Singleline);

        #endregion
    }
}
