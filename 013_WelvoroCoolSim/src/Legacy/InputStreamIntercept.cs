/*
 * Wraps a StreamReader so each nonblank line read through ReadLine is stored both in a local list
 * and in the current StreamData load, while the session reporter's progress advances with the
 * share of the stream consumed. CheckStream reads without recording, so LineNo counts only
 * ReadLine's lines.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Legacy
{
    public class InputStreamIntercept
    {
        StreamReader m_reader;
        int m_pos;
        long m_length;
        long m_charPos;
        List<string> m_stringList;

        public int LineNo
        {
            get
            {
                return m_pos;
            }
        }

        public List<string> Lines { get { return m_stringList; } }

        public InputStreamIntercept(StreamReader reader)
        {
            m_reader = reader;
            m_pos = 0;
            m_stringList = new List<string>();
            m_length = reader.BaseStream.Length;
            m_charPos = 0;
        }

        public string CheckStream()
        {
            string input = m_reader.ReadLine();
            // Skips blank lines and returns the first nonblank one, or an empty string at end of
            // stream; lines read here are never counted, stored or reported.
            while (string.IsNullOrEmpty(input))
            {
                if (m_reader.EndOfStream) return string.Empty;
                else
                {
                    input = m_reader.ReadLine();
                }
            }

            return input;
        }

        public string ReadLine()
        {
            string input = m_reader.ReadLine();
            

            // Blank lines and the null returned at end of stream go back unrecorded and leave
            // progress unchanged.
            if (string.IsNullOrEmpty(input))
            {
                return input;
            }

            StreamData.AddLine(input);
            m_stringList.Add(input);
            m_pos++;
            // Two extra characters per line stand for the line terminator.
            m_charPos += input.Length + 2;

            IReporter r = ApplicationManager.Instance.CurrentApplication.Session.Reporter;
            double width = r.Width;

            // The fraction read, from 0 to 1, is mapped onto the reporter's band that ends at
            // PercentEnd and starts Width below it.
            r.PercentValue = (long)NumericUtilities.Interpolate((double)m_charPos / (double)m_length, 0d, 1d, r.PercentEnd - width, r.PercentEnd);

            return input;
        }

        public Boolean EndOfStream()
        {
            return m_reader.EndOfStream;
        }

        public void Close()
        {
            m_reader.Close();
        }
    }
}
