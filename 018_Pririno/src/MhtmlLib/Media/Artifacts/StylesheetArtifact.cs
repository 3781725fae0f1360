/*
 * A text artifact for stylesheet content that adds nothing to TextArtifact.
 */
using System.IO;

namespace Pririno.MhtmlLib.Media.Artifacts
{
  public class StylesheetArtifact : TextArtifact
  {
    public StylesheetArtifact(Stream contentData) : base (contentData)
    {
    }    
  }
}
