using System;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Helpers for naming, checking and locating user-defined library components.
    /// </summary>
    public static class LibraryEntry
    {
        public const int MaxNameLength = 255;

        // The placeholder model name, and the maker used when none is given.
        public const string UserDefined = "UserDefined";
        public const string UserDefinedMaker = "User Defined";

        /// <summary>
        /// The catalogs whose names appear in the object type, in table order, with GENERAL
        /// added last when it is among the tables.
        /// </summary>
        public static List<string> CatalogsFor( string objectType, IEnumerable<string> tables )
        {
            // A null type matches nothing. Matching is a plain substring test against the
            // upper-cased type, so table names must be upper case to ever match.
            string type   = (objectType ?? string.Empty).ToUpperInvariant();
            var    found  = new List<string>();
            bool   general = false;

            foreach ( string table in tables )
            {
                if ( string.IsNullOrEmpty( table ) ) continue;

                // GENERAL is held back so it always lands last. Example: type "COIL_FAN" with
                // tables FAN, GENERAL, COIL gives FAN, COIL, GENERAL.
                if ( table == "GENERAL" ) { general = true; continue; }

                if ( type.Contains( table ) && !found.Contains( table ) )
                    found.Add( table );
            }

            if ( general ) found.Add( "GENERAL" );
            return found;
        }

        /// <summary>
        /// The model name to save for a new component. An entered name wins; failing that the
        /// component's own name is used, cut to the maximum length.
        /// </summary>
        public static string DefaultModelName( string modelName, string objectName )
        {
            // A name entered by the user is trimmed but not cut to length here; Problem is what
            // checks the limit.
            if ( !IsPlaceholder( modelName ) ) return modelName.Trim();

            string objectLabel = ( objectName ?? string.Empty ).Trim();
            // Example: a 300-character object name keeps its first 255 characters, then loses any
            // trailing spaces.
            return objectLabel.Length <= MaxNameLength
                ? objectLabel
                : objectLabel.Substring( 0, MaxNameLength ).TrimEnd();
        }

        /// <summary>The manufacturer to save, defaulting to "User Defined" when none is given.</summary>
        public static string DefaultMakerName( string makerName )
        {
            return string.IsNullOrWhiteSpace( makerName ) ? UserDefinedMaker : makerName.Trim();
        }

        /// <summary>
        /// True when the model name is absent or is one of the placeholder texts.
        /// </summary>
        public static bool IsPlaceholder( string modelName )
        {
            return string.IsNullOrWhiteSpace( modelName )
                || modelName.Trim() == UserDefined
                || modelName.Trim() == "ModelUserDefined";
        }

        /// <summary>
        /// Describes what is wrong with a value that is to be saved, or null when it is fine.
        /// </summary>
        public static string Problem( string value, string what )
        {
            // The length is measured after trimming, so surrounding spaces don't count toward
            // MaxNameLength.
            string trimmed = ( value ?? string.Empty ).Trim();

            if ( trimmed.Length == 0 )
                return "Enter a " + what + ".";

            if ( trimmed.Length > MaxNameLength )
                return "Shorten the " + what + " to " + MaxNameLength + " characters (it has " + trimmed.Length + ").";

            return null;
        }

        /// <summary>A value quoted as a string literal for a filter, with embedded single quotes doubled.</summary>
        public static string Quote( string value )
        {
            // Doubling single quotes keeps a name such as O'Brien inside the literal as
            // 'O''Brien'. Null becomes ''.
            return "'" + ( value ?? string.Empty ).Replace( "'", "''" ) + "'";
        }

        /// <summary>
        /// The condition that finds one saved component by its model name and manufacturer.
        /// </summary>
        public static string NameAndMakerWhere( string modelName, string makerName )
        {
            return "ModelName=" + Quote( modelName ) + " And MakerName=" + Quote( makerName );
        }

        /// <summary>The condition that finds a pasted component by its GUID.</summary>
        public static string GuidWhere( string guid )
        {
            return "GUID=" + Quote( guid );
        }

        /// <summary>
        /// Where a component is taken from or saved to. The library is left off when there
        /// is only one library.
        /// </summary>
        public static string Place( string library, string catalog, bool oneLibrary )
        {
            string place = LibraryList.FriendlyCatalog( catalog );
            // The separator is the single character "›", not ">".
            return oneLibrary ? place : LibraryList.FriendlyLibrary( library ) + " › " + place;
        }
    }
}
