using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
   /// <summary>One option in a filter, with how many parts it leaves in.</summary>
   /// <remarks>A null value is "anything", so a filter can always be turned back off.</remarks>
   public sealed class LibraryChoice
   {
      /// <summary>
      /// Null means "anything"; otherwise this is the displayed text that the facet compares
      /// against.
      /// </summary>
      public string Value { get; }
      public int Count { get; }
      public string Text { get; }
      public LibraryChoice(string value, int count, string text) { Value = value; Count = count; Text = text; }
      public override string ToString() { return Text; }
   }

   /// <summary>A filter on the values of one field.</summary>
   public sealed class LibraryFacet
   {
      /// <summary>
      /// Index into the catalog's fields, which Value reads for every part.
      /// </summary>
      internal int Field;
      public string Key { get; internal set; }
      public string Label { get; internal set; }
      /// <summary>
      /// Null while the filter is off; otherwise it is matched against displayed text, ignoring
      /// case.
      /// </summary>
      public string Selected { get; internal set; }
      public List<LibraryChoice> Choices { get; internal set; } = new List<LibraryChoice>();
   }
}
