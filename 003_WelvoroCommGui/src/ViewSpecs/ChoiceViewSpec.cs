/*
 * String editor that also carries three comma-delimited lists: the choices, those currently
 * available, and their display labels. On reset, an empty Choices list is filled from the bound
 * atom's acceptable values and pushed to the control when it differs. On refresh, non-empty lists
 * go to the control before the inherited string sync.
 */
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /*==========================================================================
     * CLASS ChoiceViewSpec
     */
    public class ChoiceViewSpec : StringViewSpec, IChoiceView
    {
        /// <summary>
        /// All three lists start empty, which is the state reset and refreshValues treat as unset.
        /// </summary>
        protected string m_availableChoices = string.Empty;
        protected string m_choices = string.Empty;
        protected string m_choicelabels = string.Empty;

        #region Public properties ============================================

        /// <summary>
        /// The text is copied as is; this class never splits it on commas.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ChoiceViewSpec")]
        [Description( "A comma delimeted list of choices." )]
        public virtual string Choices
        {
            get
            {
                return m_choices;
            }
            set
            {
                m_choices = value;
            }
        }
        [StateProperty(FieldTypes.Text)]
        [Category("ChoiceViewSpec")]
        [Description( "A comma delimeted list of available choices." )]
        public virtual string AvailableChoices
        {
            get
            {
                return m_availableChoices;
            }
            set
            {
                m_availableChoices = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ChoiceViewSpec")]
        [Description( "A comma delimeted list of choice labels." )]
        public virtual string ChoiceLabels
        {
            get
            {
                return m_choicelabels;
            }
            set
            {
                m_choicelabels = value;
            }
        }


        #endregion

        #region Constructors ================================================
        public ChoiceViewSpec() : base()
        {
            m_type = ControlTypes.ChoiceEditor;
        }
        #endregion
        #region Overrides ====================================================
        /// <summary>
        /// Runs the base reset first and acts only when the control implements IChoiceView. Choices
        /// are taken from the data only while the list is empty. Once AcceptableValuesAsString has
        /// been stored, later resets keep it even if the atom's acceptable values change. If the
        /// bound object is not an atom, Choices stays empty.
        /// </summary>
        protected override void reset( ICommContext context )
        {
            base.reset( context );
            if ( m_control is IChoiceView iv)
            {
                if ( string.IsNullOrEmpty( Choices ) )
                {
                    // CurrentNode is set for the GetData lookup as in AtomViewSpec, but here no
                    // buddy fallback is tried.
                    context.CurrentNode = this;
                    List<ICommBase> l = GetData( context );
                    if ( l.Count > 0 && l[0] is IAtomComm )
                    {
                        Choices = ( (IAtomComm)l[0] ).AcceptableValuesAsString;
                    }
                }
                // We make sure we over write the values from control, since the control is not in the document model, it can not apply.
                if ( ((IChoiceView)m_control).Choices != this.Choices )
                    ( (IChoiceView)m_control ).Choices = this.Choices;
            }
        }
        /// <summary>
        /// Each list is pushed to the control only when it is non-empty, so empty spec values never
        /// clear the control's own lists, and before the base refresh fills the drop-down from them.
        /// </summary>
        protected override void refreshValues( ICommContext context )
        {
            if(m_control != null && !string.IsNullOrEmpty( Choices ) )
                ( (IChoiceView)m_control ).Choices = this.Choices;
            if(m_control != null && !string.IsNullOrEmpty( AvailableChoices ) )
                ( (IChoiceView)m_control ).AvailableChoices = this.AvailableChoices;
            if(m_control != null && !string.IsNullOrEmpty( ChoiceLabels ) )
                ( (IChoiceView)m_control ).ChoiceLabels = this.ChoiceLabels;
            base.refreshValues( context );
        }
        #endregion
    }

}
