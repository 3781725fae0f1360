/*
 * Wraps an EditScriptsCtrl as a GUI proxy whose value is the control's list of string pairs.
 * constructControls builds the edit control and makes it both m_control and m_container.
 * initializeControls anchors it on all sides, turns off its scrollbars and subscribes to its
 * text-change event, so every edit makes the view spec apply values for the current context.
 * Value, RawValue and StringValue all read through to the control's Texts.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Atoms;
using System.ComponentModel;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.UserControls;
using WeifenLuo.WinFormsUI.Docking;


namespace Welvoro.Comm.Gui.WinProxy
{
    public class DebugScriptsPanelWinProxy : WinFormsProxy, IValue<List<CBPair<string,string> >> 
    {
        private EditScriptsCtrl m_espanel;

        public override bool CanHaveLabel { get { return false; } } // The label cannot have children so control cannot have label.
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }


        #region IValue Implementation
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public  List<CBPair<string,string>> Value
        {
            get{

                // Falls back to a fresh empty list when the control is not an EditScriptsCtrl, so
                // this getter does not return null on that path; the setter drops the value in
                // that case.
                if (m_control is EditScriptsCtrl)
                {
                    return ((EditScriptsCtrl)m_control).Texts;
                }
                return new List<CBPair<string,string>>();
            }
            set
            {

                if (m_control is EditScriptsCtrl)
                {
                    ((EditScriptsCtrl)m_control).Texts = value;
                }
            }
        }/* Value */ 

        [Browsable(false)]
        public object RawValue 
        { 
            get { return Value; }
            // A non-null value that is not a List<CBPair<string,string>> throws
            // InvalidCastException here.
            set { Value = (List<CBPair<string, string>>)value; } 
        }

        [Browsable(false)]
        public string StringValue
        { 
            get { return Value.ToString(); } 
            // Writes are ignored; the text only changes through Value or the control itself.
            set { } 
        }
        #endregion

                protected override void constructControls()
        {
            m_espanel = new EditScriptsCtrl();
            m_container = m_control = m_espanel;
            base.constructControls();
        }

        protected override void initializeControls()
        {
            m_espanel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;
            m_espanel.OnEditScriptsTextChanged += new Welvoro.Comm.Gui.UserControls.EditScriptsTextChanged(panel_OnEditScriptsTextChanged);

            m_espanel.HorizontalScroll.Enabled = false;
            m_espanel.VerticalScroll.Enabled = false;

            base.initializeControls();

        }

        void panel_OnEditScriptsTextChanged()
        {
            // Pushes the edited scripts back through the view spec for the current context each
            // time the control reports a change.
            ViewSpec.ApplyValues(ViewSpec.CurrentContext, true);
        }

        /// <summary>
        /// The body is empty and does not call the base, so attaching to a parent runs none of the
        /// base class's AddedToParent logic.
        /// </summary>
        public override void AddedToParent(IControlProxy parent)
        {

        }
    }
}
