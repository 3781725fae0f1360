using System.Drawing;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// The product logo shown by the sign-in and welcome pages.
    /// </summary>
    public static class CoolSimMark
    {
        public const string ResourceName = "CoolSimLogo.png";

        /// <summary>
        /// The logo from the current application's resources, or null when it has none.
        /// </summary>
        public static Bitmap Load()
        {
            IApplicationComm app = ApplicationManager.Instance.CurrentApplication;
            Image image = app != null ? app.GetResourceAsImage(ResourceName) : null;
            return image != null ? new Bitmap(image) : null;
        }
    }
}
