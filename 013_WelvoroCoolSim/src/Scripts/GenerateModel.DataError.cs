/*
 * Declares a private, sealed exception inside GenerateModel that carries only a text message.
 */
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.CoolSimRSFLib;
using System;

namespace Welvoro.CoolSim.Scripts
{
  public partial class GenerateModel : CompiledScriptEntry
  {
    #region  Define exceptions

    private sealed class ModelScriptDataError : Exception
    {
      /// <summary>
      /// Hands the message unchanged to Exception and keeps no inner exception.
      /// </summary>
      public ModelScriptDataError(string message)
       : base(message)
      {

      }
    }

    #endregion
  }
}
