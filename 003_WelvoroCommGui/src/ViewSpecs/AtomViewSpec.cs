/*
 * Keeps a single-valued control proxy and one data object in sync in both directions. Each sync
 * first resolves the bound object with GetData for the current context. When that yields nothing
 * and a buddy is set, it falls back to looking up DataPath in the buddy container. refreshValues
 * copies data into the control, while applyValues copies the control back into an atom, an atom
 * list or a setup aid. Both directions record the control's last non-empty string in LastRawValue,
 * which FireValueChanged later reports as the original value.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using static System.Windows.Forms.VisualStyles.VisualStyleElement;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;



namespace Welvoro.Comm.Gui.ViewSpecs
{
    /*==========================================================================
     * CLASS AtomViewSpec
     */
    public abstract class AtomViewSpec<T> : NodeViewSpec , IValueSpec<T>

    {
        #region Protected fields ============================================
        /// <summary>
        /// Backing store for LastRawValue; the constructor sets it to an empty string, and
        /// afterwards refreshValues and applyValues only ever store non-empty control strings in
        /// it.
        /// </summary>
        private string m_rawValue;

        #endregion

        #region Public properties ============================================

        /// <summary>
        /// FireValueChanged sends this under the key OriginalValue, so an event carries the control
        /// text as last synchronised rather than the new text.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("AtomViewSpec")]
        [Description( "Raw string value from control." )]
        public virtual string LastRawValue
        {
            get => m_rawValue;
            set => m_rawValue = value;
        }
        /// <summary>
        /// Untyped pass-through to the control proxy: reads give null and writes are dropped when
        /// the proxy does not implement IValue.
        /// </summary>
        public virtual object ProxyRawValue
        {
            get
            {
                
                if ( ControlProxy != null && ControlProxy is IValue value )
                    return value.RawValue;
                return null;
            }
            set
            {
                if ( ControlProxy != null && ControlProxy is IValue ivalue )
                    ivalue.RawValue = value;
            }
        }
        /// <summary>
        /// Same pass-through for the proxy's string form, with the same null result and dropped
        /// writes when there is no IValue proxy.
        /// </summary>
        public virtual string ProxyStringValue
        {
            get
            {
                if ( ControlProxy != null && ControlProxy is IValue value )
                    return value.StringValue;
                return null;
            }
            set
            {
                if ( ControlProxy != null && ControlProxy is IValue ivalue )
                    ivalue.StringValue = value;
            }
        }
        /// <summary>
        /// Typed pass-through; a proxy that implements only the untyped IValue counts as missing
        /// here, so reads return default(T), for example false for a bool spec, and writes are
        /// dropped.
        /// </summary>
        public virtual T ProxyValue
        {
            get
            {
                if ( ControlProxy != null && ControlProxy is IValue<T> value )
                    return value.Value;
                return default;
            }
            set
            {
                if ( ControlProxy != null && ControlProxy is IValue<T> tvalue )
                    tvalue.Value = value;
            }
        }
        #endregion

        /*----------------------------------------------------------------------
         * CONSTRUCTORS
         */
        #region Constructors =================================================
        public AtomViewSpec()
        {
            m_rawValue = string.Empty;
        }
        #endregion

        #region Overrides ====================================================
        /// <summary>
        /// A ValueChanged event is handled here only when this spec sent it; if the proxy holds a
        /// value, ApplyValues runs with the event's context and handling stops. A self-sent
        /// ValueChanged with a non-IValue proxy is also swallowed, because the else branch is the
        /// only path to the base handler.
        /// </summary>
        public override void HandleCommandEvent( ICommBase sender, CommandEventArgs args )
        {
            if ( args.CommandName == "ValueChanged" && ( sender == this ) )
            {
                if ( ControlProxy is IValue )
                {
                    ApplyValues( args.Context, false );
                    return;
                }
            }
            else
            {
                base.HandleCommandEvent( sender, args );
            }
        }


        /// <summary>
        /// Returns the typed value held by the bound data object. It returns default(T) when there
        /// is no IValue proxy, nothing resolves, or the first match is not an IAtomComm of T; for
        /// example, a bool spec bound to an integer atom returns false.
        /// </summary>
        public virtual T GetDataValue( ICommContext context )
        {
            T ret = default(T);
            if ( ControlProxy != null && ControlProxy is IValue pv )
            {
                // Set before GetData so the lookup runs from this spec; the change stays on the
                // shared context after the method returns.
                context.CurrentNode = this;
                List<ICommBase> l = GetData( context );
                // Buddy Aid
                if ( l.Count == 0 && !string.IsNullOrEmpty(this.BuddyId) )
                {
                    // Fallback when the spec's own lookup finds nothing: if the buddy is a
                    // container, search it for the same DataPath; only the first entry of the list
                    // is used afterwards.
                    var aid = GetBuddy( context );
                    if ( aid is IContainerComm aidCont )
                    { 
                        var obj = aidCont.FindObject<ICommBase>( DataPath, context );
                        if ( obj != null )
                            l.Add( obj );
                    }
                }
                if ( l.Count > 0 )
                {
                    var obj = l[0];
                    if ( obj is IAtomComm<T> iac )
                    {
                        ret = iac.Value;
                    }

                }
            }
            return ret;
        }


        /// <summary>
        /// Runs the base refresh first, then pushes the data value into the control only when it
        /// differs from the control text and the two are not both empty. Data "5" with control "5"
        /// skips the write, data "" with control null also skips, and data "7" with control "5"
        /// writes the raw value. Range limits are copied on every pass, and an atom list always
        /// overwrites the control.
        /// </summary>
        protected override void refreshValues( ICommContext context )
        {
            base.refreshValues( context );
            if ( ControlProxy != null && ControlProxy is IValue pv )
            {
                context.CurrentNode = this;
                bool hasChanged = false;
                List<ICommBase> l = GetData( context );
                // Buddy Aid
                if ( l.Count == 0 && !string.IsNullOrEmpty(this.BuddyId) )
                {
                    // Same buddy fallback as in GetDataValue.
                    var aid = GetBuddy( context );
                    if ( aid is IContainerComm aidCont )
                    { 
                        var obj = aidCont.FindObject<ICommBase>( DataPath, context );
                        if ( obj != null )
                            l.Add( obj );
                    }
                }
                ICommBase tobj = null;
                if ( l.Count > 0 && l[0] is IAtomComm )
                {
                    var obj = (IAtomComm)l[0];
                    tobj = obj;
                    string currentRaw = getRawStringValue( tobj, context );
                    if ( obj.ValueAsString() != currentRaw )
                    {
                        // Treats null and empty as equal, so an unset atom does not overwrite an
                        // empty control.
                        if ( !( string.IsNullOrEmpty( obj.ValueAsString() ) && string.IsNullOrEmpty( currentRaw ) ) )
                        {
                            hasChanged = setRawValue( obj.RawValue, context );
                        }
                    }
                    // Copied even when the value itself did not change, so range edits on the atom
                    // reach the control.
                    setMinimum( obj, context );
                    setMaximum( obj, context );
                }
                else if ( l.Count > 0 && l[0] is IAtomList )
                {
                    var obj = (IAtomList)l[0];
                    tobj = obj;
                    hasChanged = setRawValue( obj.RawValues, context );
                }

                // LastRawValue moves only after a reported write and only to a non-empty control
                // string, so a cleared control keeps the previous text as the original value.
                if ( ( hasChanged && ControlProxy is IValue ) && (!String.IsNullOrEmpty( getRawStringValue( tobj, context ) ) ))
                {
                    LastRawValue = ( (IValue)ControlProxy ).StringValue; }
            }
        }

        /// <summary>
        /// Hook for subclasses; its result decides whether refreshValues records LastRawValue, and
        /// the base version always reports a change.
        /// </summary>
        protected virtual bool setRawValue( Object raw, ICommContext context )
        {
            ( (IValue)ControlProxy ).RawValue = raw;
            return true;
        }

        /// <summary>
        /// Applies the atom's raw lower bound only to proxies that implement IValueRange; the
        /// result tells whether it was applied.
        /// </summary>
        protected virtual bool setMinimum( IAtomComm obj, ICommContext context )
        {
            if ( ControlProxy is IValueRange )
            {
                ( (IValueRange)ControlProxy ).RawMinimum = obj.RawRangeMin;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Upper-bound counterpart of setMinimum, with the same IValueRange test.
        /// </summary>
        protected virtual bool setMaximum( IAtomComm obj, ICommContext context )
        {
            if ( ControlProxy is IValueRange )
            {
                ( (IValueRange)ControlProxy ).RawMaximum = obj.RawRangeMax;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Conversion hook used by applyValues; the base version returns the control's raw value
        /// whatever orig is.
        /// </summary>
        protected virtual object getRawValue( ICommBase orig, ICommContext context )
        {
            return ( (IValue)ControlProxy ).RawValue;
        }
        protected virtual string getRawStringValue( ICommBase orig, ICommContext context )
        {
            return ( (IValue)ControlProxy ).StringValue;
        }

        /// <summary>
        /// After the base apply, writes the control value to whatever the lookup found. A
        /// parentless atom, or an atom tagged "Property" when a setup aid exists, is also forwarded
        /// to the aid under DataPath. The aid is the buddy if it is an IGuiSetupAid, otherwise the
        /// context object named "Aid". An atom list receives the control's raw value cast to
        /// List&lt;object&gt;.
        /// </summary>
        protected override void applyValues( ICommContext context )
        {
            base.applyValues( context );
            if ( ControlProxy != null && ControlProxy is IValue )
            {
                context.CurrentNode = this;
                List<ICommBase> l = GetData( context );
                // Buddy Aid
                if ( l.Count == 0 && !string.IsNullOrEmpty(this.BuddyId) )
                {
                    var aid = GetBuddy( context );
                    if ( aid is IContainerComm aidCont )
                    { 
                        var obj = aidCont.FindObject<ICommBase>( DataPath, context );
                        if ( obj != null )
                            l.Add( obj );
                    }
                }
                if ( l.Count > 0 && l[0] is IAtomComm )
                {
                    var obj = (IAtomComm)l[0];
                    var ps = obj.Parent != null ? obj.Parent.Name : string.Empty;
                    bool isProperty = obj.Tag is string t && ( t == "Property" );
                    // && binds tighter than ||, so a parentless atom qualifies with or without an
                    // aid, while a property atom needs one; if the chosen aid is null, the ?.
                    // below skips SetData.
                    if ( string.IsNullOrEmpty(ps ) ||  isProperty && ( GetBuddy( context ) is IGuiSetupAid || context.GetObject("Aid") != null ) )
                    {
                        obj.RawValue = getRawValue( obj, context );
                        ( (IGuiSetupAid)( GetBuddy( context ) is IGuiSetupAid ? GetBuddy( context ) : (IGuiSetupAid)context.GetObject("Aid") ) )?.SetData(DataPath, getRawValue( obj, context ), context );
                    }
                    else
                    {
                        obj.RawValue = getRawValue( obj, context );
                    }
                }
                else if ( l.Count > 0 && l[0] == this )
                {
                    // The lookup resolved back to this spec, so no atom holds the value; it
                    // reaches only the aid stored in the context.
                    if ( context.GetObject("Aid") != null )
                    {
                        var aid = (IGuiSetupAid)context.GetObject("Aid");
                        aid.SetData(DataPath, getRawValue( aid, context ), context );
                    }

                }
                else if ( l.Count > 0 && l[0]  is IAtomList )
                {
                    var obj = (IAtomList)l[0];
                    obj.RawValues = (List<Object>)getRawValue( obj, context );
                }
                if ( ControlProxy is IValue && !String.IsNullOrEmpty( ((IValue)ControlProxy).StringValue ) )
                {
                    LastRawValue = ( (IValue)ControlProxy ).StringValue;
                }
            }
        }

        /// <summary>
        /// Builds the payload before firing: the spec name, the data value, LastRawValue as
        /// OriginalValue and the control text as ValueChanged. The dictionary stays empty when the
        /// proxy has no value. A buddy is appended to the sender id, so GUID a1 with BuddyId b2
        /// gives "a1,b2".
        /// </summary>
        public virtual void FireValueChanged( bool fireEvent )
        {
            var dict = new Dictionary<string, object>();
            if ( ControlProxy is IValue )
            {
                dict.Add( "Name", this.Name );
                // GetDataValue reads the data object, not the control, so this is the value stored
                // at the time of the call.
                dict.Add( "TargetValueBeforeChange", GetDataValue( CurrentContext ) );
                dict.Add( "OriginalValue", LastRawValue );
                dict.Add( "ValueChanged", ( (IValue)ControlProxy ).StringValue );
            }
            var senderId = GUID;
           if (!string.IsNullOrEmpty ( this.BuddyId) )
            {
                senderId = GUID + "," + BuddyId;
            }
            var args = new CommandEventArgs( "ValueChanged", senderId, CurrentContext, dict );
            FireEvent( args , fireEvent);
        }
        #endregion

        #region IValueSpec<T> Members

        /// <summary>
        /// Returns the proxy as IValue&lt;T&gt;, or null when it lacks the typed interface, even if
        /// it implements IValue.
        /// </summary>
        public virtual IValue<T> GetValueTProxy( ICommContext context )
        {
            if ( ControlProxy is IValue<T> )
            {
                return (IValue<T> )ControlProxy;
            }
            return null;    
        }
        public virtual IValue GetValueProxy( ICommContext context )
        {
            if ( ControlProxy is IValue )
            {
                return (IValue )ControlProxy;
            }
            return null;    
        }
        #endregion
    }

}
