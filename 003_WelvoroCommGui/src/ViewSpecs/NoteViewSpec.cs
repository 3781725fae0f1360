using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>A Label that shows a note with a heading and a kind.</summary>
    public class NoteViewSpec : LabelViewSpec
    {
        /// <summary>
        /// Fills its parent on all sides by default.
        /// </summary>
        public NoteViewSpec()
        {
            Dock        = AlignmentTypes.DockFill;
            LeftPadding = -1;
        }

        /// <summary>
        /// Starts empty rather than null, so a heading that was never set reads as an empty string.
        /// </summary>
        private string m_heading = string.Empty;

        /// <summary>The note's heading, above its text.</summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NoteViewSpec")]
        [Description("The note's heading, above its text.")]
        public virtual string Heading
        {
            get { return m_heading; }
            set { m_heading = value; }
        }

        /// <summary>
        /// The setter does not check the value, so any string is stored even though the description
        /// lists four kinds.
        /// </summary>
        private string m_kind = "Info";

        /// <summary>Info, Warning, Error or Hint.</summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NoteViewSpec")]
        [Description("Info, Warning, Error or Hint.")]
        public virtual string Kind
        {
            get { return m_kind; }
            set { m_kind = value; }
        }
    }
}
