namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// One field of a library component, with its key, label and units.
    /// </summary>
    public sealed class LibraryField
    {
        public string Key   { get; }
        public string Label { get; }
        public string Units { get; }

        public LibraryField( string key, string label, string units )
        {
            // Null key and units become empty strings. A label that is missing falls back to the
            // key, and either one is passed through LibraryList.Words.
            Key   = key ?? string.Empty;
            Label = LibraryList.Words( string.IsNullOrEmpty( label ) ? Key : label );
            Units = units ?? string.Empty;
        }
    }

    /// <summary>One component, as the model layer sees it.</summary>
    public sealed class LibraryPart
    {
        public string   Guid   { get; }
        public string   Name   { get; }
        public object[] Values { get; }

        public LibraryPart( string guid, string name, object[] values )
        {
            Guid   = guid ?? string.Empty;
            Name   = name ?? string.Empty;
            // A null values array becomes an empty one, so Values is never null.
            Values = values ?? new object[0];
        }
    }
}
