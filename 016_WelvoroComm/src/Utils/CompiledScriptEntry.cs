using System;
using System.Text;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Convenience base for C# script implementations.  <c>Print(...)</c> /
    /// <c>PrintComma(...)</c> capture output as plain text in an internal buffer;
    /// <see cref="TakeOutput"/> returns the captured text and clears the buffer.
    /// </summary>
    public abstract class CompiledScriptEntry : ScriptEntry
    {
        private readonly StringBuilder m_output = new StringBuilder();
        private bool m_softspace;

        /// <summary>
        /// Return accumulated <c>Print(...)</c> output and reset the buffer.
        /// </summary>
        public string TakeOutput()
        {
            string taken = m_output.ToString();
            m_output.Clear();
            return taken;
        }

        /// <summary>
        /// Mirrors Python 2's bare <c>print</c> statement — emits a newline.
        /// </summary>
        protected void Print()
        {
            Write("\n");
            m_softspace = false;
        }

        /// <summary>
        /// Mirrors Python 2 <c>print value</c> — str() the argument and emit a newline,
        /// inserting a leading space if a prior <see cref="PrintComma"/> left the output
        /// in a softspace state.
        /// </summary>
        protected void Print(object value)
        {
            WriteSoftspace();
            Write(Py.Text(value));
            Write("\n");
        }

        /// <summary>
        /// Mirrors Python 2 <c>print a, b, c</c> — each argument is str()'d and
        /// space-joined, followed by a newline.
        /// </summary>
        protected void Print(params object[] values)
        {
            if (values == null)
            {
                Print((object)null);
                return;
            }
            if (values.Length == 0)
            {
                Print();
                return;
            }
            for (int i = 0; i < values.Length - 1; i++)
            {
                PrintComma(values[i]);
            }
            Print(values[values.Length - 1]);
        }

        /// <summary>
        /// Mirrors Python 2 <c>print value,</c> — emits str(value), inserting a
        /// leading space if needed, and leaves the output in a softspace state so the
        /// next <see cref="Print(object)"/> inserts the separator.
        /// </summary>
        protected void PrintComma(object value)
        {
            WriteSoftspace();
            string text = Py.Text(value);
            Write(text);
            m_softspace = !text.EndsWith("\n", StringComparison.Ordinal);
        }

        private void WriteSoftspace()
        {
            if (m_softspace)
            {
                m_softspace = false;
                Write(" ");
            }
        }

        private void Write(string text)
        {
            // Normalise line endings to CRLF.
            m_output.Append(text.Replace("\n", "\r\n"));
        }
    }
}
