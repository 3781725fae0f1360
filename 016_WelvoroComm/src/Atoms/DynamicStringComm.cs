using System;
using System.ComponentModel;
using System.Globalization;
using System.Collections.Generic;
using System.Linq;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A dynamic string template object.
    /// </summary>
    public class DynamicStringComm : TemplateComm, IDynamicStringComm
    {
        /// <summary>
        /// Comma delimeted list of commands to run each cycle.
        /// </summary>
        [Category( "DynamicStringComm" )]
        [Description( "Comma delimeted list of data items." )]
        [StateProperty( FieldTypes.Text )]
        public string Args
        {
            get
            {
                return m_args;
            }
            set
            {
                m_args = value;
            }
        }
        /// <summary>
        /// The result of the last post process run.
        /// </summary>
        [Category( "DynamicStringComm" )]
        [Description( "The value of the last run." )]
        [StateProperty( FieldTypes.Text )]
        public string LastFormattedResult
        {
            get
            {
                return m_lastFormattedResult;
            }
            set
            {
                m_lastFormattedResult = value;
            }
        }
        /// <summary>
        /// If true, then treat the arguments as paths to other comm objects.
        /// </summary>
        [Category( "DynamicStringComm" )]
        [Description( "If true, treat args as paths to data." )]
        [StateProperty( FieldTypes.Boolean )]
        public bool IsArgsPathData
        {
            get
            {
                return m_isArgsPathData;
            }
            set
            {
                m_isArgsPathData = value;
            }
        }
        /// <summary>
        /// Set to true to have arg data printed out in culture format of local machine.
        /// </summary>
        [Category( "DynamicStringComm" )]
        [Description( "If true, want arg data in local culture." )]
        [StateProperty( FieldTypes.Boolean )]
        public bool WantLocalCulture
        {
            get
            {
                return m_wantLocalCulture;
            }
            set
            {
                m_wantLocalCulture = value;
            }
        }
        /// <summary>
        /// Basic construction constructor.
        /// </summary>
        public DynamicStringComm()
        {
            // By default Args are paths to comm objects, and their values are formatted in the
            // machine's culture.
            m_isArgsPathData = true;
            m_wantLocalCulture = true;
        }
        /// <summary>
        /// Turns a value string with arguments into finished string.
        /// </summary>
        /// <param name="strValue">The value as template, i.e. "{0}"</param>
        /// <param name="args">The arguments to use (either a string like 1,2,3,4), or if
        ///                    interpret them as paths to other comm objects,
        ///                    then for example /path/to/value1,/path/to/value2.</param>
        /// <param name="context">The context for the comm object.</param>
        /// <returns>The value as a formatted string.</returns>
        public static string GetFormattedString( string strValue, string args, Welvoro.Comm.Context.ICommContext context )
		{
			// A temporary object is built so the static call runs the same PostProcess path as an
			// instance.
			DynamicStringComm dynamic_comm = new DynamicStringComm();
			dynamic_comm.Value = strValue;
			dynamic_comm.Args = args;
			// Process is expected to run PostProcess, so the result is the filled template.
			return dynamic_comm.Process( context );
		}
        /// <summary>
        /// Resolves all arguments passed to this object into templated string value.
        /// </summary>
        /// <param name="text">Will be this object's Value</param>
        /// <param name="context">The context.</param>
        /// <returns>The finished string if we are able to resolve the templated values.</returns>
        public override string PostProcess( string text, ICommContext context )
        {
            // The base template step runs first; the arguments then fill the resulting string, not
            // the raw text.
            string templateString = base.PostProcess( text, context );

            // Get the actual object array for the args.
            object[] objects;
            // Path mode passes each found atom's RawValue to the formatter, so numbers format as
            // the raw stored value rather than the display value.
            if ( IsArgsPathData )
            {
                // Get list objects.
                List<ICommBase> items = PathComm.FindObjects( Args, context );

                // Create object for these and their values if atom object.
                List<object> values = new List<object>();
                foreach ( ICommBase item in items )
                {
                    // Items that are not atoms are dropped without a placeholder, so later values
                    // shift down to lower {n} indexes.
                    if ( item is IAtomComm )
                    {
                        values.Add( ( (IAtomComm)item ).RawValue );
                    }
                }

                // Set data from the object list.
                objects = values.ToArray();
            }
            else
            {
                char[] splitter = new char[]{ ',' };
                // In literal mode the text is split on commas with no trimming, so "1, 2" yields
                // "1" and " 2".
                objects = string.IsNullOrEmpty( Args ) ? new object[0] : Args.Split( splitter );
            }

            // Bail if objects identified is zero.
            if ( objects.Length == 0 )
                return templateString;

            // Have arguments, format string with them and bail.
            string returnString = templateString;
            IFormatProvider fmtProvider = null;
            // Culture choice only matters for formattable values. The string pieces of literal
            // mode come out the same in either culture.
            fmtProvider = WantLocalCulture ?
                CultureInfo.CurrentCulture : Config.Instance.InvariantCultureInfo;
            // A format error, such as a {n} index beyond the argument count, leaves the template
            // text unfilled.
            try
            {
                returnString = string.Format( fmtProvider, templateString, objects );
            }
            catch ( FormatException )
            {
            }

            // Save the result.
            LastFormattedResult = returnString;

            // LastFormattedResult is saved even when formatting failed, holding the unfilled
            // template.
            return returnString;
        }

        /// <summary>
        /// Backer for contained arguments for this system.
        /// </summary>
        private string m_args;
        /// <summary>
        /// SAVED RESULT of the LAST POSTPROCESS.
        /// </summary>
        private string m_lastFormattedResult;
        /// <summary>
        /// If true, treat the arguments as paths to other comm objects, if false,
        /// treat the arguments as is.
        /// </summary>
        private bool m_isArgsPathData;
        /// <summary>
        /// If true, want local culture string form of data items retrieved, false
        /// causes their format to be invariant.
        /// </summary>
        private bool m_wantLocalCulture;
    }
}
