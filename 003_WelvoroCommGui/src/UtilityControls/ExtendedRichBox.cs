/*
 * Extends RichTextBox toward coloring code that sits between two marker tokens. parseText splits
 * the text with a regular expression. Using the SyntaxReader loaded by LoadSyntax and the
 * CodeMarkerBegin/CodeMarkerEnd strings, it records marker, comment, function and keyword tokens
 * with their positions in m_buffer. colorText walks those entries in order, painting each gap and
 * each token with the configured colors and fonts, then restores the user's selection. Painting is
 * paused through the static m_allowPainting flag, which WndProc checks for WM_PAINT; OnTextChanged
 * turns it off around ParseAndColor unless DontParse is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.UtilityControls
{
    public class ExtendedRichBox : RichTextBox
    {

        #region Data
        /// <summary>
        /// One classified token; Position and Length are character offsets into Text taken from the
        /// regex match, and colorText passes them straight to Select.
        /// </summary>
        struct WordAndPosition
        {
            public string Word;
            public int    Position;
            public int     Length;
            public WordType Type;

            /// <summary>
            /// Debug text form of an entry, ending in a newline.
            /// </summary>
            public override string ToString()
            {
                return "Word = " + Word + ", Position = " + Position + ", Length = " + Length + ", Type = " + Type + "\n";
            }

        }

        /// <summary>
        /// Classification written by parseText and switched on by colorText.
        /// </summary>
        enum WordType
        {
            Unknown = 0,
            Function,
            Keyword,
            Syntax,
            Special,
            StartCode,
            EndCode,
            StartComment,
            EndComment,
            StartLineComment
        }

        /// <summary>
        /// Win32 paint message number, compared against incoming messages in WndProc.
        /// </summary>
        private const short WM_PAINT = 0x000F;
        /// <summary>
        /// The begin and end markers must each equal one whole regex token, such as &lt;% or %&gt;,
        /// because parseText compares tokens with exact string equality.
        /// </summary>
        private string m_beginCode;
        private string m_endingCode;
        private SyntaxReader m_syntaxReader;
        /// <summary>
        /// Filled from index 0 by parseText and read up to the returned count by colorText; it
        /// needs room for every kept token before a parse.
        /// </summary>
        private WordAndPosition[] m_buffer;
        /// <summary>
        /// Static, so turning it off pauses painting in every ExtendedRichBox instance at once, not
        /// only the one being recolored.
        /// </summary>
        public static bool m_allowPainting = true;
        private Color m_texts;
        private Color m_functions;
        private Color m_comments;
        private Color m_keywords;
        private bool m_dontParse;
        
        private System.ComponentModel.IContainer components;

        #endregion

        #region Construction and Setup

        public ExtendedRichBox()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }
        /// <summary>
        /// Registers the control with a designer container so the container disposes it.
        /// </summary>
        public ExtendedRichBox(System.ComponentModel.IContainer container)
        {
            container.Add(this);

            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// parseText takes the comment markers and the function and keyword lookups from the reader
        /// created here, so this must run before any parse.
        /// </summary>
        public void LoadSyntax(string name)
        {           
            m_syntaxReader = new SyntaxReader(name);                     
        }
        #endregion

        #region Properties

        public string CodeMarkerBegin
        {
            get {
                return m_beginCode;
            }
            set {
                m_beginCode = value;
            }
        }

        public string CodeMarkerEnd
        {
            get {
                
                   return m_endingCode;
            }
            set {
               
                   m_endingCode = value;
            }
        }

        /// <summary>
        /// Applied to ordinary text before an opening marker and after the last entry.
        /// </summary>
        public Color TextsColor
        {
            get{
                return m_texts;
            }
            set{
                m_texts = value;
            }
        }

        public Color FunctionsColor
        {
            get
            {
                return m_functions;
            }
            set
            {
                m_functions = value;
            }
        }

        /// <summary>
        /// Used for comment markers and for the body between a block-comment start and end.
        /// </summary>
        public Color CommentsColor
        {
            get
            {
                return m_comments;
            }
            set
            {
                m_comments = value;
            }
        }

        public Color KeywordsColor
        {
            get
            {
                return m_keywords;
            }
            set
            {
                m_keywords = value;
            }
        }

        /// <summary>
        /// When true, OnTextChanged leaves the text as it is.
        /// </summary>
        public bool DontParse
        {
            get
            {
                return m_dontParse;
            }
            set
            {
                m_dontParse = value;
            }
        }

        #endregion
        #region Windows API Overrides

        /// <summary>
        /// While m_allowPainting is false, WM_PAINT is answered with a zero result and never
        /// reaches the base control, so the many selection and color changes of a recolor are not
        /// drawn one by one; every other message passes through.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_PAINT && m_allowPainting == false)
            {
                m.Result = IntPtr.Zero;
                
            }
            else
            {
                base.WndProc (ref m);
            }
        }

        #endregion
        #region Private Code Text Implementation

        /// <summary>
        /// Scans tokens with three states: lastCoded between the code markers, lastCommented inside
        /// a block comment, and isLineStart inside a single-line comment. Inside code, tokens are
        /// tried in a fixed order: end marker, comment start, comment end, single-line comment
        /// start, function, keyword. Anything else is dropped. Returns how many entries were
        /// written.
        /// </summary>
        private int parseText(string text)
        {            
            // Clear the Buffer
            m_buffer.Initialize();

            // The comment markers come from the loaded syntax's special entries, so they change
            // with the syntax.
            string commentMarkerBegin = m_syntaxReader.GetSpecial("CommentStart");
            string commentMarkerEnd   = m_syntaxReader.GetSpecial("CommentEnd");

            string commentStartInLine = m_syntaxReader.GetSpecial("SingleComment");

            int count = 0;

            // Get the separate words
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex("\\w+|\\n|<%|%>|#|[^ A-Za-z<%0-9#]+", 
                System.Text.RegularExpressions.RegexOptions.Compiled | 
                System.Text.RegularExpressions.RegexOptions.IgnoreCase); 
            System.Text.RegularExpressions.Match m;

            bool lastCommented = false;
            bool lastCoded = false;
            bool isLineStart = false;
            
            
            // Spaces match none of the alternatives and are skipped, so "<% if x %>" yields the
            // tokens <%, if, x and %>.
            for (m = r.Match(text); m.Success; m = m.NextMatch())
            {
                string type = m.Value;
                WordType wordType = WordType.Unknown;

                // A newline closes a single-line comment. The comment-start entry, still the last
                // one written because every token after it was skipped, is stretched to reach the
                // newline: with the marker at 10 and the newline at 15, its Length becomes 5.
                if (type == "\n")
                {
                    if (isLineStart)
                    {
                        isLineStart = false;
                        m_buffer[count - 1].Length = (m.Index - m_buffer[count - 1].Position);
                    }
                    continue;
                }
                // The rest of a single-line comment is not classified.
                if (isLineStart)
                    continue;

                // Outside code everything except the begin marker is ignored.
                if (!lastCoded)
                {
                    if (type == m_beginCode)
                    {
                        wordType = WordType.StartCode;
                        lastCoded =true;
                    }
                    else
                        continue;
                }
                else if (type == m_endingCode && lastCoded)
                {
                    wordType = WordType.EndCode;
                    lastCoded =false;
                }

                else if (commentMarkerBegin == type && lastCommented == false)
                {
                    wordType = WordType.StartComment;
                    lastCommented = true;
                }
                else if (commentMarkerEnd == type && lastCommented == true)
                {
                    wordType = WordType.EndComment;
                    lastCommented = false;
                }
                else if (commentStartInLine == type)
                {
                    wordType = WordType.StartLineComment;
                    isLineStart = true;
                }
                else if (m_syntaxReader.IsFunction(type))
                {
                    wordType = WordType.Function;
                }
                else if (m_syntaxReader.IsKeyword(type))
                {
                    wordType = WordType.Keyword;
                }
                else if (lastCoded || lastCommented || isLineStart)
                {
                    continue;
                }
                else if (m_syntaxReader.IsSpecial(type))
                {
                    wordType = WordType.Special;
                }
                // Only classified tokens are stored, each in the next free slot.
                if (wordType != WordType.Unknown)
                {
                    m_buffer[count].Word = m.Value;
                    m_buffer[count].Position = m.Index;
                    m_buffer[count].Length = m.Length;
                    m_buffer[count].Type = wordType;

                    ++count;
                }
                

            }

            return count;

            
        }

        public void ParseAndColor ()
        {
            
        }


        /// <summary>
        /// Walks the entries in order, keeping lastColored as the end of the last painted token.
        /// For each entry it first paints the gap from lastColored to the token start, then the
        /// token itself, then advances lastColored. Example: with lastColored 0 and a StartCode
        /// entry at 4 with length 2, characters 0 to 4 get TextsColor in Arial, characters 4 to 6
        /// get the marker color, and lastColored becomes 6.
        /// </summary>
        private void colorText(int count)
        {
            // Saved because every Select call below moves the user's caret and selection.
            int originalPos = this.SelectionStart;
            int originalSelLength = this.SelectionLength;
            int lastColored = 0;
            

            // True from a StartCode entry through its EndCode entry; selects Courier New for code
            // and Arial outside it.
            bool enableCoding = false;
            
            for (int pos = 0; pos < count;++pos)
            {
                WordAndPosition currentWord = m_buffer[pos];
                int stPos = 0;
                int enPos = 0;
                Color clr = Color.Black;
                Font oldFont = (enableCoding) ? new Font("Courier New",10) : new Font("Arial",10);
                switch (currentWord.Type)
                {
                    case WordType.Function:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored); 
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;

                        // Priming the next stage
                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = this.FunctionsColor;
                        break;

                    case WordType.StartCode:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored); 
                        // Text before the opening marker is ordinary text, so it gets TextsColor
                        // rather than black.
                        this.SelectionColor = TextsColor;
                        this.SelectionFont = oldFont;

                        enableCoding = true;  

                        // Priming the next state
                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = Color.Red;
                        oldFont = new Font("Arial",10,FontStyle.Bold);
                        break;

                    case WordType.EndCode:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored); 
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;               
                        
                        // priming the next state
                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = Color.Red;
                        oldFont = new Font("Arial",10,FontStyle.Bold);
                        break;

                    case WordType.StartComment:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored); 
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;

                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = this.CommentsColor;
                        break;

                    case WordType.EndComment:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored); 
                        // The gap before a comment end is the comment body, so it takes the
                        // comment color.
                        this.SelectionColor = this.CommentsColor;
                        this.SelectionFont = oldFont;

                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = this.CommentsColor;
                        break;

                    case WordType.StartLineComment:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored); 
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;

                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        // parseText stretched this marker's Length to the end of its line, so the
                        // whole comment line is painted.
                        clr = this.CommentsColor;
                        break;

                    case WordType.Keyword:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored);
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;

                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = this.KeywordsColor;
                        break;

                    case WordType.Special:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored);
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;


                        // Priming the next stage
                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = Color.Red;
                        break;

                    case WordType.Syntax:
                        // Set the color for the text somewhere here
                        this.Select(lastColored, currentWord.Position - lastColored);
                        this.SelectionColor = Color.Black;
                        this.SelectionFont = oldFont;

                        enPos = currentWord.Length;
                        stPos = currentWord.Position;
                        clr = this.KeywordsColor;
                        break;
                    // Unknown leaves stPos and enPos at zero, so nothing is painted for it.
                    case WordType.Unknown:
                        break;
                        
                }

                // enPos holds the token length and stPos its start, matching Select(start,
                // length).
                if (enPos != stPos)
					
                {

					// Inside code the token font becomes Courier New, replacing the bold Arial
					// chosen for the markers.
					if (enableCoding == true) oldFont = new Font("Courier New",10);
                    this.Select(stPos, enPos);
                    this.SelectionColor = clr;
                    this.SelectionFont = oldFont;

                    lastColored = stPos + enPos;
                }
                // Cleared only after the closing marker is painted, so the marker itself still
                // uses the code font.
                if (currentWord.Type == WordType.EndCode)
                    enableCoding = false;

                
            }

            // Set the rest of the text to the text color
            this.Select (lastColored, this.Text.Length - lastColored);
            this.SelectionColor = this.TextsColor;

            if (originalPos >= 0)
                this.Select (originalPos, originalSelLength);
        }
        #endregion

        /// <summary>
        /// Painting is turned off and layout suspended around ParseAndColor, then both are
        /// restored; ResumeLayout(false) skips an immediate layout pass.
        /// </summary>
        protected override void OnTextChanged(EventArgs e)
        {

            // Chain event
            base.OnTextChanged (e);

            // Call the parser
            if (this.DontParse == false)
            {
                m_allowPainting = false;
                this.SuspendLayout();

                this.ParseAndColor();
                m_allowPainting = true;
				this.ResumeLayout(false);
            }
        }

        /// <summary>
        /// Tab returns false without reaching the base handler, so it is not used for dialog focus
        /// movement and stays with this control.
        /// </summary>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            if (keyData == Keys.Tab)
            {
                int selStart = this.SelectionStart;
                int selLength =  this.SelectionLength;

                if (selLength > 0)
                    this.Text.Remove(selStart,selLength);


                this.Text.Insert (selStart, "\t");
                return false;
            }
            else
                return base.ProcessDialogKey (keyData);
        }
        #region Control related

        protected override void Dispose(bool disposing)
        {
            if(disposing) {
                if(components != null) {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code
		
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion
        #endregion
    }
}
