namespace Welvoro.Comm.Graphics.Interfaces
{
    using Welvoro.Graphics.Base;
    using Welvoro.Graphics.Interfaces;
    using System.Collections.Generic;

    /// <summary>
    /// A single rendering view bound to an engine; UnhookEngine and InitializeEngine detach and
    /// attach it.
    /// </summary>
    public interface IGraphicsViewport
    {
        bool HasLighting { get; set; }

        bool HasShadows { get; set; }

        bool ShowObjectTexts { get; set; }

        bool Scribe { get; set; }

        bool IsOrtho { get; set; }

        bool Suspended { get; set; }

        /// <summary>
        /// Anti-aliasing sample count.
        /// </summary>
        int AASamples { get; set; }

        IGraphicsEngineWithEvents Engine { get; set; }

        void SetStandardView(StandardView view);

        void FitView();

        /// <summary>
        /// Filename and extension are passed separately.
        /// </summary>
        void CaptureImage(string filename, string ext);

        void PrintImage();

        void SetHome();

        void UnhookEngine();

        void InitializeEngine();

        /// <summary>Returns a list of KeyValuePair of objectGUID: World Coordinate combos from the 
        /// last click of the mouse.</summary>
        /// <param name="x">Viewer X Position</param>
        /// <param name="y">Viewer Y Position</param>
        List<KeyValuePair<string, Vec3<double>>> GetIntersections(int x, int y);

        /// <summary>Returns list of Object GUIDs that inside or that are intersected by  
        /// the viewer coordinates of the marquee selection.</summary>
        List<string> GetIntersections(int startX, int startY, int endX, int endY);
    }
}
