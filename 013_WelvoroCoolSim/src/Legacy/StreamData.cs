/*
 * Holds process-wide static state: one list of lines per document load. StartNewLoad opens a new
 * list and makes it current, and AddLine appends to it, so StartNewLoad must run before any
 * AddLine.
 */
using System.Collections.Generic;

namespace Welvoro.CoolSim.Legacy
{
    public static class StreamData
    {
        private static List<List<string>> m_documentLoads;
        private static int m_documentLoadsPos;
        private static int m_currentLine;

        static StreamData()
        {
            m_documentLoadsPos = -1;
            m_documentLoads = new List<List<string>>();
        }

        public static void StartNewLoad()
        {
            // m_currentLine is the zero-based index of the last line added to the current load, or
            // -1 when none has been.
            m_currentLine = -1;
            m_documentLoadsPos++;
            m_documentLoads.Add(new List<string>());
        }

        public static string GetLastLine()
        {
            if(m_currentLine < 1)
            {
                return string.Empty;
            }

            return m_documentLoads[m_documentLoadsPos][m_currentLine];
        }

        public static int GetLastLineNumber()
        {
            return m_currentLine;
        }   

        public static void AddLine(string line)
        {
            m_currentLine++;
            m_documentLoads[m_documentLoadsPos].Add(line);
        }
    }
}
