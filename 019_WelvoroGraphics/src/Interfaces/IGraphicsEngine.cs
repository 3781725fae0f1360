using System;
using System.Collections.Generic;

using Welvoro.Graphics.Base;

namespace Welvoro.Graphics.Interfaces {
	/// <summary>
	/// Delegate for catching events.
	/// </summary>
	public delegate void GraphicsEventHandler( string id );

	/// <summary>
	/// The SceneChangeEventHandler is for catching events when the scene changes.
	/// </summary>
	public delegate void SceneChangeEventHandler();

	/// <summary>
	/// The main graphics engine interface.
	/// </summary>
	public interface IGraphicsEngine {
		/// <summary>
		/// Initialize.
		/// </summary>
		void Initialize();
		
		/// <summary>
		/// Acquires a lock if enabled.
		/// </summary>
		/// <param name="timeout">The amount of time in mseconds to try and acquire it.</param>
		/// <returns>A bool indicating success.</returns>
		/// <remarks>If true the lock was acquired. False if otherwise.</remarks>
		bool AcquireLock( int timeout );

		/// <summary>
		/// Releases the internal lock.
		/// </summary>
		void ReleaseLock();

		/// <summary>
		/// Indicates if the graphics engine is thread safe.
		/// </summary>
		bool ThreadSafe {
			// Whether AcquireLock actually takes the lock depends on this setting.
			get;
			set;
		}

		/// <summary>
		/// Indicates if the graphics engine is locked.
		/// </summary>
		bool Locked {
			get;
		}

		/// <summary>
		/// Creates a graphics object, and appends it to the currently selected
		/// parent (or scene root if not selected ) object.
		/// </summary>
		/// <param name="id">The string id.</param>
		/// <param name="go">The graphics object to be added.</param>
		/// <returns>True if successful.</returns>
		bool CreateObject( string id, GraphicsObject go );

		/// <summary>
		/// Creates a graphics object, and appends it to the currently selected
		/// parent (or scene root if not selected ) object. And sets it as the parent.
		/// </summary>
		/// <param name="id">The string id.</param>
		/// <param name="go">The graphics object to be added.</param>
		/// <param name="set_as_parent">Set this object as the current parent object.</param>
		/// <returns>True if successful.</returns>
		bool CreateObject( string id, GraphicsObject go, bool set_as_parent );

		/// <summary>
		/// Pops the current parent.
		/// </summary>
		/// <returns>Returns true if the pop was successful. False if otherwise.</returns>
		bool PopParent();

		/// <summary>
		/// Pushes graphics onto the stack of parent objects.
		/// </summary>
		/// <param name="id">The ID of the current parent.</param>
		/// <param name="go">The graphics object to be used as the parent.</param>
		void PushObject( string id, GraphicsObject go );

		/// <summary>
		/// Selects an object given the provided string identifier.
		/// </summary>
		/// <param name="id">The string ID of the object.</param>
		/// <returns>True if successful.</returns>
		bool Select( string id );
		/// <summary>
		/// Pointer overload for callers holding a native node, such as one resolved through GetID.
		/// </summary>
		bool Select( IntPtr obj );

		/// <summary>
		/// Deselects an object that is currently selected and is in the scene.
		/// </summary>
		/// <param name="id">The string id of the object.</param>
		/// <returns>True if the object was found and deselected.</returns>
		bool Deselect( string id );
		bool Deselect( IntPtr obj );

		/// <summary>
		/// Toggles the select/deselect of an object.
		/// </summary>
		/// <param name="id">The object's id.</param>
		/// <returns></returns>
		bool ToggleSelect( string id );
		bool ToggleSelect( IntPtr obj );

		/// <summary>
		/// Deselcts all objects.
		/// </summary>
		void DeselectAll();
		/// <summary>
		/// Marks the current selection for redraw.
		/// </summary>
		void InvalidateSelected();

		/// <summary>
		/// Reports the rotation as an axis and an angle rather than per-axis amounts. Returns false
		/// when nothing is reported.
		/// </summary>
		bool GetObjectTransform( string id, out Vec3<double> translation, out Vec3<double> scale,
			out Vec3<double> axis, out double angle );

		/// <summary>
		/// Returns the string id given the pointer obj.
		/// </summary>
		/// <param name="obj">The pointer to the object.</param>
		/// <returns>A string representing the ID associated.</returns>
		string GetID( IntPtr obj );

		/// <summary>
		/// Tests if the id is already used.
		/// </summary>
		/// <param name="id">The ID to be tested.</param>
		/// <returns>True if the id is used.</returns>
		bool ObjectExists( string id );

		/// <summary>
		/// Returns a list of intersecting objects.
		/// </summary>
		/// <param name="id">The id of the object to be tested.</param>
		/// <returns>A list of intersecting IDs.</returns>
		/// <remarks>Note if empty it could mean that id does not exist.</remarks>
		List<string> GetIntersecting( string id );

		/// <summary>
		/// Returns the min and max bounding box of an id'd object.
		/// </summary>
		/// <param name="id">The id of the object.</param>
		/// <param name="min">The minimum point of the bounding box.</param>
		/// <param name="max">The maximum point of the bounding box.</param>
		/// <returns></returns>
		bool GetObjectBoundingBox( string id, out Vec3<double> min, out Vec3<double> max );

		/// <summary>
		/// Updates an object given the provided string id and graphics object.
		/// </summary>
		/// <param name="id">The id of the object stored in the scene.</param>
		/// <param name="go"></param>
		/// <returns>True if the object was found and updated.</returns>
		bool Update( string id, GraphicsObject go );

		/// <summary>
		/// Delete the identified object.
		/// </summary>
		/// <param name="id">The String ID of the object.</param>
		/// <returns>True if the object was found and deleted.</returns>
		bool Delete( string id );

		/// <summary>
		/// Deletes all currently selected objects.
		/// </summary>
		/// <returns>True if at least one object was deleted.</returns>
		bool DeleteSelected();

		/// <summary>
		/// Deletes all of the objects associated with the scene. Clears the scene.
		/// </summary>
		/// <returns>True if successful.</returns>
		bool DeleteAll();

		/// <summary>
		/// Sets the color for the specified object given the string id.
		/// </summary>
		/// <param name="id">The string ID.</param>
		/// <param name="color">The color to be set.</param>
		/// <returns>True if successful.</returns>
		bool SetColor( string id, Color color );
		/// <summary>
		/// The sort flag controls whether the object takes part in transparency sorting after the
		/// colour change.
		/// </summary>
		bool SetColor( string id, Color color, bool sort );

		/// <summary>
		/// Sets the color of currently selected objects to this color.
		/// </summary>
		/// <param name="color">The color to be set.</param>
		/// <returns>True if successfully set.</returns>
		bool SetColorSelected( Color color );
		bool SetColorSelected( Color color, bool sort );

		bool SetLogo( string id, System.Drawing.Bitmap image );
		/// <summary>
		/// Raw pixel data whose layout is given by the format. The width and height must match the
		/// buffer.
		/// </summary>
		bool SetLogo( string id, byte[] data, int width, int height, TextureFormat format );

		/// <summary>
		/// Groups the currently selected objects, combining them under one graphics
		/// object that then modifies all of their transforms. (Translations).
		/// </summary>
		/// <returns>True if successfully grouped.</returns>
		bool GroupSelected();

		/// <summary>
		/// UnGroups 'all' grouped objects.
		/// </summary>
		/// <returns>True if successful.</returns>
		bool UnGroupSelected();

		/// <summary>
		/// Lines the selected objects up on the given face. The overload with a location aligns
		/// them to that coordinate instead.
		/// </summary>
		bool AlignSelected( AlignFaces face );
		bool AlignSelected( AlignFaces face, double location );

		/// <summary>
		/// Closes the gap between selected objects.
		/// </summary>
		/// <param name="dir">The Axis to shift along.</param>
		/// <returns>True if success.</returns>
		bool CloseGapsOnSelected( Axis dir );

		/// <summary>
		/// Translates the identified object by the specific xyz amount.
		/// </summary>
		/// <param name="id">The string id.</param>
		/// <param name="trans">The amount to translate.</param>
		/// <returns>True if the object was translated.</returns>
		bool Translate( string id, Vec3<double> trans );
		/// <summary>
		/// Applies the same relative translation to every selected object.
		/// </summary>
		bool TranslateSelected( Vec3<double> trans );

		/// <summary>
		/// Rotates the identified object by the specific xyz amounts.
		/// </summary>
		/// <param name="id">The string id.</param>
		/// <param name="rot">The amount to rotate.</param>
		/// <returns>True if the rotation was successful.</returns>
		bool Rotate( string id, Vec3<double> rot );
		bool RotateSelected( Vec3<double> rot );

		/// <summary>
		/// Scales the object given the string id and a vector to scale by.
		/// </summary>
		/// <param name="id">The string id.</param>
		/// <param name="scale">The amount to scale by.</param>
		/// <returns>True if the object was found and scaled.</returns>
		bool Scale( string id, Vec3<double> scale );
		bool ScaleSelected( Vec3<double> scale );

		/// <summary>
		/// Sets the absolute transformation of the object.
		/// </summary>
		/// <param name="id">The id of the object.</param>
		/// <param name="trans">The new translation.</param>
		/// <returns>True if identified object was set.</returns>
		bool SetTranslation( string id, Vec3<double> trans );

		/// <summary>
		/// Sets the absolute rotation of the identified object.
		/// </summary>
		/// <param name="id">The id of the object.</param>
		/// <param name="rot">The new rotation.</param>
		/// <returns>True if the identified object was set.</returns>
		bool SetRotation( string id, Vec3<double> rot );

		/// <summary>
		/// Sets the absoluted scale of the identified object.
		/// </summary>
		/// <param name="id">The id of the object.</param>
		/// <param name="scale">The new scale.</param>
		/// <returns>True if the identified object was set.</returns>
		bool SetScale( string id, Vec3<double> scale );

		/// <summary>
		/// Hides the identified object.
		/// </summary>
		/// <param name="id">The string identifier.</param>
		void HideObject( string id );

		/// <summary>
		/// Shows the identified object.
		/// </summary>
		/// <param name="id">The string identifier.</param>
		void ShowObject( string id );

		void HideSelected();
		void ShowHidden();
		void ShowOnlySelected();

		/// <summary>
		/// Called after a batch of creates, to complete the scene built so far.
		/// </summary>
		void FinishScene();

		/// <summary>
		/// Returns the root node.
		/// </summary>
		IntPtr RootNode {
			get;
		}

		/// <summary>
		/// Returns the pointer to the scene root node.
		/// </summary>
		IntPtr SceneRoot {
			get;
		}

		/// <summary>
		/// Turns the showing of strings on.
		/// </summary>
		bool ShowNames {
			get;
			set;
		}

		/// <summary>
		/// Exports this scene under a graphics object structure. To the filename
		/// specified.
		/// </summary>
		/// <param name="filename">The export filename.</param>
		void ExportScene( string filename );
	};

	/// <summary>
	/// Graphics Engine with events.
	/// </summary>
	public interface IGraphicsEngineWithEvents : IGraphicsEngine {
		/// <summary>
		/// Object Selected Event.
		/// </summary>
		event GraphicsEventHandler ObjectSelected;

		/// <summary>
		/// Object Deselected Event.
		/// </summary>
		event GraphicsEventHandler ObjectDeselected;

		/// <summary>
		/// Object deleted Event.
		/// </summary>
		event GraphicsEventHandler ObjectDeleted;

		/// <summary>
		/// Scene Changed Event.
		/// </summary>
		event SceneChangeEventHandler SceneChanged;

		/// <summary>
		/// New Scene Event.
		/// </summary>
		event SceneChangeEventHandler NewScene;

		/// <summary>
		/// Object Transformed Event.
		/// </summary>
		event GraphicsEventHandler ObjectTransformed;
	}
}
