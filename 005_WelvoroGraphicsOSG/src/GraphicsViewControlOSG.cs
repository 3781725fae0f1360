/*
 * Hosts an OpenSceneGraph viewer inside a Windows Forms user control. It holds native pointers to
 * the viewer, overlay, underlay, manipulator and edit handler, and exposes view, lighting, shadow
 * and selection settings to a graphics engine. The constructor loads cursors and default colors,
 * and InitContext must then be called to set up OSG and, unless rendering is threaded, start a
 * repaint timer. Without threading, each paint draws one frame and slows the timer by the average
 * draw time of the last eight frames. Box zoom and box selection keep their corners with Y flipped
 * to a bottom-up origin for the overlay, and events raised from other threads are marshalled to
 * the UI thread with Invoke.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Threading;
using System.Reflection;
using System.Runtime.InteropServices;
using System.ComponentModel;

using osgViewer;
using NativeSceneGraph;

using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Base;

namespace Welvoro.Graphics.OSG
{
    public partial class GraphicsViewControlOSG : UserControl, IGraphicsViewControl
    {
        /// <summary>
        /// Multicast delegate behind the YZeroIntersected event, combined and removed under the
        /// instance lock by the event accessors.
        /// </summary>
        private Welvoro.Graphics.Interfaces.YZeroPlaneInterSectionEventHandler mYZeroIntersected;

        private Welvoro.Graphics.Interfaces.SceneUpdatedEventHandler mSceneUpdated;

        //
        // protected members
        //

        protected unsafe osgViewer.Viewer *mViewer;
        protected unsafe OverlayGraphics *mOverlay;
        protected unsafe UnderlayGraphics *mUnderlay;
        protected unsafe ImageCaptureCallback *mImageCaptureCallback;
        protected unsafe CameraManipulator *mManipulator;
        protected unsafe NativeSceneGraph.Group *mViewerRoot;
        protected unsafe EditObjectHandler *mEditHandler;
        protected int mViewerLockTimeout = 100;
        protected Thread mOSGThread;
        protected ReaderWriterLock mViewerRWLock;
        protected unsafe IGraphicsEngineWithEvents mEngine = null;
        protected MouseEventArgs mMouseDownArgs = null;
        protected System.Windows.Forms.Timer mFrameTimer;
        /// <summary>
        /// Base repaint timer interval in milliseconds, about 60 frames per second; OnPaint adds
        /// the measured average draw time to it.
        /// </summary>
        protected int mDefaultRefreshInterval = 17;
        /// <summary>
        /// Running draw-time sum and frame count, reset together after every eight painted frames.
        /// </summary>
        protected double mAccumulatedFrameTime = 0.0;
        protected int mAccumulatedFrameCount = 0;
        protected double mFOVY = 30.0;
        protected bool mBoxZoomMode = false;
        protected bool mBoxSelectionMode = false;
        /// <summary>
        /// Box zoom and selection corners; the end Y values are stored as Height - y, so they count
        /// from the bottom edge.
        /// </summary>
        protected int mStartX;
        protected int mStartY;
        protected int mEndX;
        protected int mEndY;
        protected bool mSuspendRendering = false;
        protected bool mUserInvalidated = false;
        protected StandardView mCurrentView = StandardView.kDefaultView;
        protected int mNumSamples = 0;
        protected bool mOSGInitialized = false;
        protected bool mEnableLighting = true;
        protected bool mOrtho = false;
        protected bool mDisplayTriad = true;
        protected bool mThreadedRender = false;
        protected ShadowMode mShadowMode = ShadowMode.kNoShadows;
        protected IntPtr mScenePtr;
        protected Cursor mRotateCursor;
        protected Cursor mZoomCursor;
        protected Cursor mPanCursor;
        protected Cursor mMagnifyCursor;
        protected Cursor mRotateXCursor;
        protected Cursor mRotateYCursor;
        protected Cursor mRotateZCursor;
        protected Welvoro.Graphics.Base.Color mGradientTopColor;
        protected Welvoro.Graphics.Base.Color mGradientBottomColor;
        protected Welvoro.Graphics.Base.Color mClearColor;
        private Container components;

        /// <summary>
        /// State passed as a plain object to YZeroIntersectedCallback: the control to raise the
        /// event on and the X and Z of the intersection.
        /// </summary>
        public class YZeroCallBackArgs
        {
            public GraphicsViewControlOSG caller;
            public double x;
            public double z;
        }

        /// <summary>
        /// Takes an object state so it fits the WaitCallback signature. When called off the UI
        /// thread, it invokes itself synchronously through the control, and that second call takes
        /// the else branch and raises the event on the UI thread.
        /// </summary>
        public static void YZeroIntersectedCallback(Object state)
        {
            YZeroCallBackArgs args = (YZeroCallBackArgs)state;
            if (args.caller.InvokeRequired)
            {
                WaitCallback cb =
                    new WaitCallback(YZeroIntersectedCallback); // raises the event on main thread
                args.caller.Invoke(cb, new object[] { state });
            }
            else
            {
                args.caller.raise_YZeroIntersected(args.x, args.z);
            }
        }


        //
        // constructors
        //

        public unsafe GraphicsViewControlOSG()
        {
            // Pointers start null so that native calls guarded by null checks do nothing until OSG
            // has been set up.
            mViewer = null;
            mOverlay = null;
            mUnderlay = null;
            mImageCaptureCallback = null;
            mManipulator = null;
            mViewerRoot = null;
            mEditHandler = null;

            // If any step before the flag is set throws, the finally block disposes the base
            // control and the exception still propagates to the caller.
            bool constructed = false;
            try
            {
                InitializeComponent();

                // cursor files must have 'Build Action' = 'Embedded Resource'
                mRotateCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("rotate.cur"));
                mZoomCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("zoom.cur"));
                mPanCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("pan.cur"));
                mMagnifyCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("magnify.cur"));
                mRotateXCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("pole_horizontal.cur"));
                mRotateYCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("pole_vertical.cur"));
                mRotateZCursor = new Cursor(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("pole_view.cur"));

                // Makes a resize invalidate the whole control, so the view is repainted at its new
                // size.
                this.ResizeRedraw = true;

                mGradientTopColor = new Welvoro.Graphics.Base.Color(0.5f, 0.745f, 0.84f, 1.0f);
                mGradientBottomColor = new Welvoro.Graphics.Base.Color(1.0f, 1.0f, 1.0f, 1.0f); // cad white
                mClearColor = new Welvoro.Graphics.Base.Color(1.0f, 1.0f, 1.0f, 1.0f); // cad white

                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    base.Dispose(true);
                }
            }
        }

        public virtual event Welvoro.Graphics.Interfaces.YZeroPlaneInterSectionEventHandler YZeroIntersected
        {
            // Synchronized locks the instance, so concurrent add and remove calls cannot lose a
            // handler when the delegate is recombined.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.mYZeroIntersected = (Welvoro.Graphics.Interfaces.YZeroPlaneInterSectionEventHandler)System.Delegate.Combine(this.mYZeroIntersected, value);
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.mYZeroIntersected = (Welvoro.Graphics.Interfaces.YZeroPlaneInterSectionEventHandler)System.Delegate.Remove(this.mYZeroIntersected, value);
            }
        }

        protected virtual void raise_YZeroIntersected(Double value0, Double value1)
        {
            // Copying the delegate to a local keeps a concurrent remove from making it null
            // between the check and the call.
            Welvoro.Graphics.Interfaces.YZeroPlaneInterSectionEventHandler ev = this.mYZeroIntersected;
            if ((ev != null))
            {
                ev(value0, value1);
            }
        }

        public virtual event Welvoro.Graphics.Interfaces.SceneUpdatedEventHandler SceneUpdated
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.mSceneUpdated = (Welvoro.Graphics.Interfaces.SceneUpdatedEventHandler)System.Delegate.Combine(this.mSceneUpdated, value);
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.mSceneUpdated = (Welvoro.Graphics.Interfaces.SceneUpdatedEventHandler)System.Delegate.Remove(this.mSceneUpdated, value);
            }
        }

        /// <summary>
        /// Same copy-then-check pattern as raise_YZeroIntersected, with a handler that takes no
        /// arguments.
        /// </summary>
        protected virtual void raise_SceneUpdated()
        {
            Welvoro.Graphics.Interfaces.SceneUpdatedEventHandler ev = this.mSceneUpdated;
            if ((ev != null))
            {
                ev();
            }
        }

        //
        // public methods
        //

        public virtual UserControl BaseControl
        {
            get
            {
                // Returns the control itself, so callers that only hold the interface can add it
                // to a form.
                return this;
            }
        }

        public virtual void InitContext()
        {
            // OSG setup must succeed before the cursor is set or the timer starts; on failure
            // nothing else here runs.
            if (!this.InitOSG())
            {
                throw new System.Exception("Failed to initialize OSG");
            }
            this.SetOSGCursor(osgViewer.GraphicsWindow.MouseCursor.InheritCursor);

            // In threaded mode no timer is made, so OnPaint draws nothing and frames come only
            // from FrameLoop.
            if (!mThreadedRender)
            {
                // set the refresh timer called at the screen refresh rate
                mFrameTimer = new System.Windows.Forms.Timer();
                mFrameTimer.Interval = mDefaultRefreshInterval;
                this.mFrameTimer.Tick += this.frameTimer_Tick;

                mFrameTimer.Start();
            }
        }

        public virtual bool SuspendRendering
        {
            get
            {
                return mSuspendRendering;
            }
            set
            {
                mSuspendRendering = value;
            }
        }

        public virtual void SetEngine(IGraphicsEngineWithEvents engine)
        {
            // Passing null only clears the engine. A non-null engine gets its root node shown as
            // the scene, and its NewScene event is routed to handleNewScene.
            mEngine = engine;
            if (engine != null)
            {
                IntPtr root = engine.RootNode;
                this.SetScene(root);

                mEngine.NewScene += new SceneChangeEventHandler(handleNewScene);
            }
        }

        public virtual void InvalidateView()
        {
            // Only sets a flag; nothing here repaints the control.
            mUserInvalidated = true;
        }

        public virtual void FitView()
        {
            // A perspective view fits the scene with DoFitView, while an orthographic view falls
            // back to HomeView.
            if (!this.Ortho)
            {
                this.DoFitView();
            }
            else
            {
                this.HomeView();
            }
        }

        public virtual unsafe void EnableColLabels(bool enable)
        {
            try
            {
                // Does nothing when no overlay exists. A failure is rethrown as a general
                // exception whose message carries the requested flag.
                if (mOverlay != null)
                {
                    mOverlay->enableColLabels(enable);
                    InvalidateView();
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception("GraphicsViewControlOSG::EnableColLabels failed, enable = " + enable);
            }
        }
        public virtual unsafe void EnableRowLabels(bool enable)
        {
            try
            {
                if (mOverlay != null)
                {
                    mOverlay->enableRowLabels(enable);
                    InvalidateView();
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception("GraphicsViewControlOSG::EnableRowLabels failed, enable = " + enable);
            }
        }

        public virtual bool Ortho
        {
            get
            {
                return mOrtho;
            }
        }
        public virtual void SetView(StandardView view)
        {
            // The stored view is also read by the box selection methods, which treat kDefaultView
            // differently from every other view.
            mCurrentView = view;
            this.HomeView();
        }

        public virtual bool Lighting
        {
            get
            {
                return mEnableLighting;
            }
            set
            {
                mEnableLighting = value;

                // Shadows are turned off before lighting is disabled, and the stored mShadowMode
                // is reapplied only after lighting is back on. mShadowMode itself is kept, so
                // turning lighting off and on again restores the earlier shadow setting.
                if (!value)
                {
                    this.UpdateShadows(Welvoro.Graphics.Base.ShadowMode.kNoShadows);
                }

                this.UpdateLighting();
                if (value)
                {
                    this.UpdateShadows(mShadowMode);
                }

                InvalidateView();
            }
        }

        public virtual bool Shadows
        {
            get
            {
                if (mShadowMode == Welvoro.Graphics.Base.ShadowMode.kNoShadows)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
            set
            {
                // true always maps to kLightSpace. With lighting off, the mode is only stored and
                // is applied later by the Lighting setter.
                if (value)
                {
                    mShadowMode = Welvoro.Graphics.Base.ShadowMode.kLightSpace;
                }
                else
                {
                    mShadowMode = Welvoro.Graphics.Base.ShadowMode.kNoShadows;
                }

                if (this.Lighting)
                {
                    this.UpdateShadows(mShadowMode);
                }
                InvalidateView();
            }
        }

        public virtual bool ShowText
        {
            get
            {
                // Both get and set go straight to the engine, so SetEngine must have supplied a
                // non-null engine first.
                return mEngine.ShowNames;
            }
            set
            {
                mEngine.ShowNames = value;
                InvalidateView();
            }
        }

        public virtual int NumSamples
        {
            get
            {
                return mNumSamples;
            }
            set
            {
                mNumSamples = value;
                return;
            }
        }

        public virtual Welvoro.Graphics.Base.Color BackgroundColor
        {
            get
            {
                return mClearColor;
            }
        }

        public virtual unsafe bool ShowTriad
        {
            get
            {
                return mDisplayTriad;
            }
            set
            {
                // The flag is kept even when no overlay exists yet; only an existing overlay is
                // told to show or hide the triad.
                mDisplayTriad = value;
                if (mOverlay != null)
                {
                    mOverlay->enableTriad(value);
                }
            }
        }

        public virtual void SetGradientColors(Welvoro.Graphics.Base.Color top, Welvoro.Graphics.Base.Color bottom)
        {
            // Only stores the colors in the fields; nothing is redrawn here.
            mGradientTopColor = top;
            mGradientBottomColor = bottom;
        }

        public virtual List<string> GetBoxIntersections(int startX, int startY, int endX, int endY)
        {
            List<string> entities = new List<string>();
            // The order of the Y values picks the query. In the default view, a box with startY <
            // endY queries with false and any other order returns an empty list. In other views,
            // startY < endY queries with true and startY > endY with false. Equal Y values always
            // give an empty list.
            if (startY < endY)
            {
                if (mCurrentView == StandardView.kDefaultView)
                {
                    entities = this.GetBoxIntersections(startX, startY, endX, endY, false);
                }
                else
                {
                    entities = this.GetBoxIntersections(startX, startY, endX, endY, true);
                }
            }
            else if (startY > endY)
            {
                if (mCurrentView != StandardView.kDefaultView)
                {
                    entities = this.GetBoxIntersections(startX, startY, endX, endY, false);
                }
            }
            return entities;
        }

        public virtual List<KeyValuePair<string, Welvoro.Graphics.Base.Vec3<double>>> GetMouseIntersections()
        {
            // Uses the cursor's position at the moment of the call rather than a stored event,
            // converted from screen to client coordinates.
            Point glob_mouse = Control.MousePosition;
            Point loc_mouse = this.PointToClient(glob_mouse);
            return this.GetIntersections(loc_mouse.X, loc_mouse.Y);
        }

        //
        // protected methods
        //

        private void DestroyContext()
        {
            this.FinalizeContext();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!mThreadedRender)
            {
                if (!SuspendRendering)
                {
                    // Trace: if eight draws take 40 ms in total, timerDelta is 5 and the interval
                    // becomes 22 ms; a total below 8 ms gives 0 and restores the 17 ms default.
                    DateTime before = DateTime.Now;
                    DrawFrame(0);
                    TimeSpan todraw = DateTime.Now - before;
                    double accumTime = mAccumulatedFrameTime + todraw.TotalMilliseconds;
                    mAccumulatedFrameTime = accumTime;
                    int accumCount = mAccumulatedFrameCount + 1;
                    mAccumulatedFrameCount = accumCount;
                    if (accumCount == 8)
                    {
                        int timerDelta = (int)((double)accumTime / 8.0);
                        if (timerDelta > 0)
                        {
                            mFrameTimer.Interval = mDefaultRefreshInterval + timerDelta;
                        }
                        else
                        {
                            mFrameTimer.Interval = mDefaultRefreshInterval;
                        }
                        mAccumulatedFrameTime = 0;
                        mAccumulatedFrameCount = 0;
                    }
                }
            }
        }

        protected unsafe void FrameLoop()
        {
            // The viewer pointer is cast to ViewerBase to call done(). The loop runs until the
            // viewer reports done, sleeping 10 ms per pass while rendering is suspended so it does
            // not spin.
            if (((osgViewer.ViewerBase*)mViewer)->done() == false)
            {
                do
                {
                    if (SuspendRendering)
                    {
                        Thread.Sleep(10);
                    }
                    else
                    {
                        DrawFrame(10);
                    }
                } while (((osgViewer.ViewerBase*)mViewer)->done() == false);
            }
        }

        protected override void OnPaintBackground(PaintEventArgs pevent)
        {
            // OSG will clear the background, so we override it here to make sure we don't
            // waste time clearing the back buffer twice.
        }

        protected override unsafe void OnSizeChanged(EventArgs e)
        {
            // The overlay and underlay get the new size before base.OnSizeChanged raises
            // SizeChanged, so handlers of that event see layers that already match.
            if (mOverlay != null)
            {
                mOverlay->resized(this.Width, this.Height);
            }
            if (mUnderlay != null)
            {
                mUnderlay->resized(this.Width, this.Height);
            }

            base.OnSizeChanged(e);
        }

        public unsafe bool UpdateBoxZoom(int x, int y)
        {
            // Returns false and leaves the rectangle alone unless box zoom mode is on. Example:
            // with Height 600, a mouse y of 100 is stored as mEndY 500.
            if (!mBoxZoomMode)
            {
                return false;
            }

            mEndX = x;
            mEndY = this.Height - y;
            if (mOverlay != null)
            {
                mOverlay->setZoomRect(mStartX, mStartY, mEndX, mEndY);
            }
            return true;
        }

        public unsafe bool UpdateBoxSelection(int x, int y)
        {
            if (!mBoxSelectionMode)
            {
                return false;
            }

            mEndX = x;
            mEndY = this.Height - y;
            // In the default view, a drag whose flipped end Y is above the start, for example
            // start 300 and end 500, is rejected with false and the overlay rectangle is not
            // updated.
            int my = mStartY;
            if (my < mEndY && mCurrentView == StandardView.kDefaultView)
            {
                return false;
            }

            if (mOverlay != null)
            {
                mOverlay->setZoomRect(mStartX, my, mEndX, mEndY);
            }
            return true;
        }

        private void InitializeComponent()
        {
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }

        protected void handleNewScene()
        {
            // A NewScene raised on another thread is re-invoked synchronously on the UI thread,
            // where the view is reset to its home position.
            if (this.InvokeRequired)
            {
                SceneChangeEventHandler cb = new SceneChangeEventHandler(handleNewScene);
                this.Invoke(cb);
            }
            else
            {
                this.HomeView();
            }
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Keeps the press arguments for later use by other members of the control.
            mMouseDownArgs = e;
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Both box modes are ended on every release, whichever of them was active.
            this.EndBoxZoom();
            this.EndBoxSelection();
            base.OnMouseUp(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
        }

        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
        {
            // On explicit disposal the native context is torn down first, and the finally block
            // makes sure the base control is still disposed if that teardown throws.
            if (A_0)
            {
                try
                {
                    this.DestroyContext();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                try
                {
                    // The finalizer path also releases the native context, then disposes the base
                    // with false.
                    this.FinalizeContext();
                }
                finally
                {
                    base.Dispose(false);
                }
            }
        }
    }
}
