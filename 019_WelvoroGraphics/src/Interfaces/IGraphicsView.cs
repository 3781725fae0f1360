using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Graphics.Base;

namespace Welvoro.Graphics.Interfaces {
	/// <summary>
	/// Receives the x and z coordinates of a point on the y = 0 plane.
	/// </summary>
	public delegate void YZeroPlaneInterSectionEventHandler( double x, double z );
	public delegate void SceneUpdatedEventHandler();

	// Standard views
	public enum StandardView {
		Perspective = 0,
		Top,
		Bottom,
		Left,
		Right,
		Front,
		Back
	}

	// I chose to use a UserControl for the view layer.  
	//
	public interface IGraphicsViewControl {
		event YZeroPlaneInterSectionEventHandler YZeroIntersected;
		event SceneUpdatedEventHandler SceneUpdated;

		// BaseControl 
		//
		//	Abstract property for access to the UserControl as it is derived by a class
		// that derives from me.  It requires that the partial designer class include
		// the root UserControl class it is deriving in in it's partial declaration.
		//
		UserControl BaseControl {
			get;
		}

		// InitContext()
		//
		//	it is required that you set the context after the window is loaded;
		// 
		// Simply call this in the window loaded event handler.  This should be called
		// once the window is loaded (not added to form, but loaded)
		//
		void InitContext();

		// SetScene 
		//
		//	SetScene is called to set the default Scene of the view, the only Scene to start
		// with.  When an object is added to the view as a Child to the Scene root,
		// the view is invalidated.
		//
		// Note: the graphics scene cannot be changed
		void SetScene( System.IntPtr sceneptr );

		// ViewControl Update params
		//
		// NOTE: These really only affect how the user views objects
		void SetEngine( IGraphicsEngineWithEvents engine );
		/// <summary>
		/// Forces a redraw. SuspendRendering can hold off drawing during bulk changes.
		/// </summary>
		void InvalidateView();
		void HomeView();
		void FitView();
		void SetView( StandardView view );
		void UpdateProjection();

		System.Drawing.Image GetImage();

		// boolean properties that turn on/off certain display elements
		bool Scribe { get; set; }
		bool Ortho { get; set; }
		bool Lighting { get; set; }
		bool Shadows { get; set; }
		bool ShowText { get; set; }

		// Control the multi-sample anti-aliasing to decrease jagged edges
		int NumSamples { get; set; }

		Color BackgroundColor { get; set; }

		bool ShowTriad { get; set; }

		void SetGradientColors( Color top, Color bottom );

		void SetRowLabels( double start, double spacing, Color color, System.Array labels );
		void SetColLabels( double start, double spacing, Color color, System.Array labels );
		void EnableColLabels( bool enable );
		void EnableRowLabels( bool enable );
		bool SuspendRendering { get; set; }

		#region Registration

		/// <summary>
		/// Picks at window coordinates. Each result pairs an object id with the hit point.
		/// </summary>
		List<KeyValuePair<string, Vec3<double>>> GetIntersections( int X, int Y );
		List<KeyValuePair<string, Vec3<double>>> GetMouseIntersections();
		/// <summary>
		/// Returns the ids of objects inside the screen rectangle between the two corners.
		/// </summary>
		List<string> GetBoxIntersections( int startX, int startY, int endX, int endY );

		#endregion
	}
}
