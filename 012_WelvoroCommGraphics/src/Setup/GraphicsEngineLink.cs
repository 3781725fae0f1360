/*
 * Wraps a graphics engine behind a weak reference, so this document object can expose the engine's
 * operations without keeping the engine alive. Each engine-facing member first tests IsEngineAlive
 * and then forwards to the engine through the Engine property. When the engine is unset or has
 * been collected, calls do nothing and return a neutral value: false, null, IntPtr.Zero, an empty
 * string or list, or zeroed out parameters. SetEngine, called directly or by the two-argument
 * constructor, must run before anything is forwarded. After the parameterless constructor every
 * engine call is a no-op.
 */
using System;
using System.Collections.Generic;

using System.Drawing;
using System.Xml.Serialization;
using System.Data;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using System.Reflection;
using System.ComponentModel;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Color = Welvoro.Graphics.Base.Color;

namespace Welvoro.Comm.Graphics.Setup
{
   public class GraphicsEngineLink : DocumentComm, IGraphicsEngine
   {
      /// <summary>
      /// Weak, so the link never extends the engine's lifetime. It stays null until SetEngine runs,
      /// and IsEngineAlive treats that as dead.
      /// </summary>
      System.WeakReference m_engine = null;
      /// <summary>
      /// Only DocumentId stores and returns this value; none of the forwarding members in this
      /// class read it.
      /// </summary>
      string m_docId = null;
      [StateProperty(FieldTypes.Boolean)]
      [Category("EngineLink")]
      [Description("")]
      public bool IsEngineAlive
      {
         get
         {
            // Both tests are needed. The null test covers a link built with the parameterless
            // constructor, and IsAlive covers an engine that has since been garbage collected.
            return (m_engine != null && m_engine.IsAlive);
         }
      }
      [StateProperty(FieldTypes.Text)]
      [Category("EngineLink")]
      [Description("")]
      public string EngineId
      {
         get
         {
            // Returns the literal text Dead in place of an identifier when no engine is reachable.
            if (!IsEngineAlive)
               return "Dead";

            // The identifier is the engine's own ToString result, so its text depends entirely on
            // the engine's type.
            return ((IGraphicsEngine)this.m_engine.Target).ToString();
         }
      }

      [Category("EngineLink")]
      [Description("")]
      public IGraphicsEngine Engine
      {
         get
         {
            // Returns null instead of throwing when the engine is gone. The forwarding members
            // below avoid dereferencing that null by testing IsEngineAlive first.
            if (!IsEngineAlive)
               return null;

            return (IGraphicsEngine)m_engine.Target;
         }
      }

      [StateProperty(FieldTypes.Text)]
      [Category("EngineLink")]
      [Description("")]
      public string DocumentId
      {
         get { return this.m_docId; }
         set { this.m_docId = value; }
      }

      [StateProperty(FieldTypes.Boolean)]
      [Category("EngineLink_ThreadSafety")]
      [Description("")]
      public bool ThreadSafe
      { 
         get 
         {
            // A dead engine reports false, the same value as a live engine that is not thread
            // safe, so false alone does not show whether the engine is alive.
            return (IsEngineAlive && this.Engine.ThreadSafe); 
         }
         set 
         {
            // When the engine is dead the value is dropped. It is not stored here and will not be
            // applied to an engine set later.
            if (IsEngineAlive)
               this.Engine.ThreadSafe = value;
         }
      }

      [LaunchableMethod("EngineLink")]
      public IntPtr RootNode
      {
         get 
         {
            // A dead engine yields IntPtr.Zero, so callers must test for zero before using the
            // handle.
            if (IsEngineAlive)
               return this.Engine.RootNode;
            return IntPtr.Zero;
         }
      }
      [StateProperty(FieldTypes.Integer)]
      [Category("EngineLink")]
      [Description("")]
      public IntPtr SceneRoot
      {
         get
         {
            // Same rule as RootNode: IntPtr.Zero stands for no reachable engine.
            if (IsEngineAlive)
               return this.Engine.SceneRoot;
            return IntPtr.Zero;
         }
      }

      [StateProperty(FieldTypes.Boolean)]
      [Category("EngineLink")]
      [Description("")]
      public bool ShowNames
      {
         get
         {
            // The && short-circuits, so Engine is read only after the liveness test succeeds.
            return (this.IsEngineAlive && Engine.ShowNames);
         }
         set
         {
            // As with ThreadSafe, a value set while the engine is dead is discarded.
            if(this.IsEngineAlive)
               Engine.ShowNames = value;
         }
      }

      /// <summary>
      /// Leaves both fields null. Until SetEngine is called, every engine-facing member returns its
      /// neutral value.
      /// </summary>
      public GraphicsEngineLink()
      {
      }
      public GraphicsEngineLink(IGraphicsEngine engine, string docId)
      {
         this.SetEngine(engine);
         this.m_docId = docId;
      }

      #region Setup
      [LaunchableMethod("EngineLink_Setup")]
      public void SetEngine(IGraphicsEngine engine)
      {
         // Replaces any earlier reference, so all later forwarding goes to the new engine; the
         // previous engine is not told about the change here.
         this.m_engine = new WeakReference(engine);
      }
      [LaunchableMethod("EngineLink_Setup")]
      public void Initialize()
      {
         // On a dead link Initialize is skipped silently, so the caller gets no sign that setup
         // did not happen.
         if (IsEngineAlive)
            Engine.Initialize();
      }
      #endregion

      #region Thread Safety
      [LaunchableMethod("EngineLink_ThreadSafety")]
      public bool AcquireLock(int timeout)
      {
         // Returns false both when the engine does not grant the lock within timeout and when no
         // engine is reachable.
         return (IsEngineAlive && Engine.AcquireLock(timeout));
      }
      [LaunchableMethod("EngineLink_ThreadSafety")]
      public void ReleaseLock()
      {
         // Does nothing when the engine is gone; the call gives no feedback either way.
         if (IsEngineAlive)
            Engine.ReleaseLock();
      }
      #endregion

      #region Adding and Removing
      [LaunchableMethod("EngineLink_Create")]
      public bool CreateObject(string id, GraphicsObject go)
      {
         // As with every bool forward below, false merges two cases: a dead engine and a refusal
         // from the engine. Test IsEngineAlive to tell them apart.
         return (IsEngineAlive && Engine.CreateObject(id, go));
      }
      [LaunchableMethod("EngineLink_Create")]
      public bool CreateObject(string id, GraphicsObject go, bool set_as_parent)
      {
         // Passes set_as_parent through unchanged. What parenting means, and how PopParent relates
         // to it, is decided by the engine.
         return (IsEngineAlive && Engine.CreateObject(id, go, set_as_parent));
      }
      [LaunchableMethod("EngineLink_Create")]
      public bool PopParent()
      {
         return (IsEngineAlive && Engine.PopParent());
      }
      [LaunchableMethod("EngineLink_Create")]
      public void PushObject(string id, GraphicsObject go)
      {
         // PushObject returns nothing, so unlike CreateObject it leaves the caller no sign when a
         // dead engine drops the object.
         if (IsEngineAlive)
            Engine.PushObject(id, go);
      }
      #endregion

      #region Selection
      /// <summary>
      /// The string and IntPtr overloads here and below route to the matching engine overload, so
      /// an object can be addressed by its id or by its native handle.
      /// </summary>
      [LaunchableMethod("EngineLink_Selection")]
      public bool Select(string id)
      {
         return (IsEngineAlive && Engine.Select(id));
      }
      [LaunchableMethod("EngineLink_Selection")]
      public bool Select(IntPtr obj)
      {
         return (IsEngineAlive && Engine.Select(obj));
      }
      [LaunchableMethod("EngineLink_Deselection")]
      public bool Deselect(string id)
      {
         return (IsEngineAlive && Engine.Deselect(id));
      }
      [LaunchableMethod("EngineLink_Deselection")]
      public bool Deselect(IntPtr obj)
      {
         return (IsEngineAlive && Engine.Deselect(obj));
      }
      [LaunchableMethod("EngineLink_Selection")]
      public bool ToggleSelect(string id)
      {
         return (IsEngineAlive && Engine.ToggleSelect(id));
      }
      [LaunchableMethod("EngineLink_Selection")]
      public bool ToggleSelect(IntPtr obj)
      {
         return (IsEngineAlive && Engine.ToggleSelect(obj));
      }
      [LaunchableMethod("EngineLink_Selection")]
      public void DeselectAll()
      {
         if (IsEngineAlive)
            Engine.DeselectAll();
      }

      [LaunchableMethod("EngineLink_Selection")]
      public void InvalidateSelected()
      {
         if (IsEngineAlive)
            Engine.InvalidateSelected();
      }
      #endregion

      #region Informational
      [LaunchableMethod("EngineLink_Informational")]
      public bool GetObjectTransform(string id, out Vec3<double> translation, out Vec3<double> scale, out Vec3<double> axis, out Double angle)
      {
         // Out parameters must be assigned on every path. The dead branch below fills them with
         // default vectors and a zero angle before returning false.
         if(IsEngineAlive)
            return Engine.GetObjectTransform(id, out translation, out scale, out axis, out angle);

         translation = new Vec3<double>();
         scale = new Vec3<double>();
         axis = new Vec3<double>();
         angle = 0;
         return false;
      }
      [LaunchableMethod("EngineLink_Informational")]
      public string GetID(IntPtr obj)
      {
         if(IsEngineAlive)
            return Engine.GetID(obj);
         // Returns string.Empty rather than null, so when the engine is gone the result can be
         // used without a null test.
         return string.Empty;
      }
      [LaunchableMethod("EngineLink_Informational")]
      public bool ObjectExists(string id)
      {
         return (IsEngineAlive && this.Engine.ObjectExists(id));
      }
      [LaunchableMethod("EngineLink_Informational")]
      public List<string> GetIntersecting(string id)
      {
         if (IsEngineAlive)
            return Engine.GetIntersecting(id);
         // When the engine is dead a new empty list is returned, so callers can enumerate it
         // directly, and changing it affects nothing else.
         return new List<string>();
      }

      [LaunchableMethod("EngineLink_Informational")]
      public bool GetObjectBoundingBox(string id, out Vec3<double> min, out Vec3<double> max)
      {
         if(IsEngineAlive)
            return Engine.GetObjectBoundingBox(id, out min, out max);

         // Default vectors, as in GetObjectTransform. Callers must rely on the false result, not
         // on these values, to know the box is invalid.
         min = new Vec3<double>();
         max = new Vec3<double>();
         return false;
      }
      #endregion

      #region Editing
      [LaunchableMethod("EngineLink_Editing")]
      public bool Update(string id, GraphicsObject go)
      {
         return (IsEngineAlive && Engine.Update(id, go));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool Delete(string id)
      {
         return (IsEngineAlive && Engine.Delete(id));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool DeleteSelected()
      {
         return (IsEngineAlive && Engine.DeleteSelected());
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool DeleteAll()
      {
         return (IsEngineAlive && Engine.DeleteAll());
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool SetColor(string id, Color color)
      {
         return (IsEngineAlive && Engine.SetColor(id, color));
      }
      /// <summary>
      /// Both SetColor overloads forward directly; the link supplies no sort value of its own.
      /// </summary>
      [LaunchableMethod("EngineLink_Editing")]
      public bool SetColor(string id, Color color, bool sort)
      {
         return (IsEngineAlive && Engine.SetColor(id, color, sort));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool SetColorSelected(Color color)
      {
         return (IsEngineAlive && Engine.SetColorSelected(color));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool SetColorSelected(Color color, bool sort)
      {
         return (IsEngineAlive && Engine.SetColorSelected(color, sort));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool SetLogo(string id, Bitmap image)
      {
         return (IsEngineAlive && Engine.SetLogo(id, image));
      }
      /// <summary>
      /// Both SetLogo forms hand the image to the engine untouched: a Bitmap, or raw bytes with
      /// width, height and TextureFormat. Nothing here checks that the byte count matches the size.
      /// </summary>
      [LaunchableMethod("EngineLink_Editing")]
      public bool SetLogo(string id, byte[] data, int width, int height, TextureFormat format)
      {
         return (IsEngineAlive && Engine.SetLogo(id, data, width, height, format));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool GroupSelected()
      {
         return (IsEngineAlive && Engine.GroupSelected());
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool UnGroupSelected()
      {
         return (IsEngineAlive && Engine.UnGroupSelected());
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool AlignSelected(AlignFaces face)
      {
         return (IsEngineAlive && Engine.AlignSelected(face));
      }
      /// <summary>
      /// The location overload passes an explicit coordinate to the engine; neither overload
      /// validates its arguments here.
      /// </summary>
      [LaunchableMethod("EngineLink_Editing")]
      public bool AlignSelected(AlignFaces face, double location)
      {
         return (IsEngineAlive && Engine.AlignSelected(face, location));
      }
      [LaunchableMethod("EngineLink_Editing")]
      public bool CloseGapsOnSelected(Axis dir)
      {
         return (IsEngineAlive && Engine.CloseGapsOnSelected(dir));
      }
      #endregion

      #region Relative Transforms
      /// <summary>
      /// Translate, Rotate and Scale act on one object by id. Their Selected forms act on whatever
      /// the engine currently has selected.
      /// </summary>
      [LaunchableMethod("EngineLink_RelativeTransforms")]
      public bool Translate(string id, Vec3<double> trans)
      {
         return (IsEngineAlive && Engine.Translate(id, trans));
      }
      [LaunchableMethod("EngineLink_RelativeTransforms")]
      public bool TranslateSelected(Vec3<double> trans)
      {
         return (IsEngineAlive && Engine.TranslateSelected(trans));
      }

      [LaunchableMethod("EngineLink_RelativeTransforms")]
      public bool Rotate(string id, Vec3<double> rot)
      {
         return (IsEngineAlive && Engine.Rotate(id, rot));
      }
      [LaunchableMethod("EngineLink_RelativeTransforms")]
      public bool RotateSelected(Vec3<double> rot)
      {
         return (IsEngineAlive && Engine.RotateSelected(rot));
      }

      [LaunchableMethod("EngineLink_RelativeTransforms")]
      public bool Scale(string id, Vec3<double> scale)
      {
         return (IsEngineAlive && Engine.Scale(id, scale));
      }
      [LaunchableMethod("EngineLink_RelativeTransforms")]
      public bool ScaleSelected(Vec3<double> scale)
      {
         return (IsEngineAlive && Engine.ScaleSelected(scale));
      }
      #endregion

      #region Absolute Transforms
      /// <summary>
      /// The vector is forwarded exactly as given; this link does no conversion or range check.
      /// </summary>
      [LaunchableMethod("EngineLink_AbsoluteTransforms")]
      public bool SetTranslation(string id, Vec3<double> trans)
      {
         return (IsEngineAlive && Engine.SetTranslation(id, trans));
      }

      [LaunchableMethod("EngineLink_AbsoluteTransforms")]
      public bool SetRotation(string id, Vec3<double> rot)
      {
         return (IsEngineAlive && Engine.SetRotation(id, rot));
      }

      [LaunchableMethod("EngineLink_AbsoluteTransforms")]
      public bool SetScale(string id, Vec3<double> scale)
      {
         return (IsEngineAlive && Engine.SetScale(id, scale));
      }
      #endregion

      #region Viewing
      [LaunchableMethod("EngineLink_Viewing")]
      public void HideObject(string id)
      {
         // The viewing methods return nothing, so on a dead link they are skipped with no
         // feedback.
         if (IsEngineAlive)
            Engine.HideObject(id);
      }

      [LaunchableMethod("EngineLink_Viewing")]
      public void ShowObject(string id)
      {
         if (IsEngineAlive)
            Engine.ShowObject(id);
      }

      [LaunchableMethod("EngineLink_Viewing")]
      public void HideSelected()
      {
         if (IsEngineAlive)
            Engine.HideSelected();
      }

      [LaunchableMethod("EngineLink_Viewing")]
      public void ShowHidden()
      {
         if (IsEngineAlive)
            Engine.ShowHidden();
      }

      [LaunchableMethod("EngineLink_Viewing")]
      public void ShowOnlySelected()
      {
         if (IsEngineAlive)
            Engine.ShowOnlySelected();
      }
      [LaunchableMethod("EngineLink_Viewing")]
      public void FinishScene()
      {
         // Skipped like the other viewing calls when the engine is gone.
         if(IsEngineAlive)
            Engine.FinishScene();
      }
      #endregion

      #region IO
      [LaunchableMethod("EngineLink_IO")]
      public void ExportScene(string filename)
      {
         // When the engine is dead no file is written, and the caller is not told.
         if (IsEngineAlive)
            Engine.ExportScene(filename);
      }

      #endregion
   }
}
