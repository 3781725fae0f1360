using System;
using System.Drawing;



using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Commands;
using Welvoro.RSFLib;

using Welvoro.CoolSim.Comms;



namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Class to represent "cell" objects.
    /// </summary>
    public class DuplicateCell
    {
        /// <summary>
        /// Getter/Setter for RowIndex property .
        /// </summary>
        public Int32 RowIndex { get; set; }

        /// <summary>
        /// Getter/Setter for ColumnIndex property .
        /// </summary>
        public Int32 ColumnIndex { get; set; }

        /// <summary>
        /// Getter/Setter for Color property .
        /// </summary>
        public Color Color { get; set; }

        /// <summary>
        /// Getter/Setter for ServerBase property .
        /// </summary>
        public ServerBase ServerBase { get; set; }

        /// <summary>
        /// Getter/Setter for Text property .
        /// </summary>
        public String Text { get; set; }

        /// <summary>
        /// Getter/Setter for Tag property .
        /// </summary>
        public String Tag { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public DuplicateCell(Int32 row, Int32 col)
        {
            // Every constructor starts white, with no ServerBase; Tag is left null by all four.
            RowIndex = row;
            ColumnIndex = col;
            Text = "";
            Color = Color.White;
            ServerBase = null;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public DuplicateCell(Int32 row, Int32 col, String text)
        {
            RowIndex = row;
            ColumnIndex = col;
            Text = text;
            Color = Color.White;
            ServerBase = null;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public DuplicateCell(String text)
        {
            // Position 0,0 is the same default as the empty constructor, not a real cell address.
            RowIndex = 0;
            ColumnIndex = 0;
            Text = text;
            Color = Color.White;
            ServerBase = null;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public DuplicateCell()
        {
            RowIndex = 0;
            ColumnIndex = 0;
            Text = "";
            Color = Color.White;
            ServerBase = null;
        }

        /// <summary>
        /// Display the cell 
        /// </summary>
        public override string ToString()
        {
            // May return null if Text was later set to null.
            return Text;
        }

    }
}
