using System;
using System.Collections;

namespace Welvoro.Graphics.Base {
	// Alignment geared for box and plane
	[Flags]
	public enum AlignFaces {
		None	= 0x0000,
		Right	= 0x0001,
		Top	= 0x0002,
		Front	= 0x0004,
		Left	= 0x0008,
		Bottom	= 0x0010,
		Back	= 0x0020,
		DefaultText = Top | Front,
		DefaultAlign = Front
	};
	public enum GraphicsObjectType {
		None,
		Box,
		Sphere,
		Cone,
		Cylinder,
		Capsule,
		File,
		Stream,
		Grid,		// Grid on top of another plane
		Arrow,
		Polygon,
		Plane,
		Frame,		// box without facces
		Point,
		Surface,
		TetMesh,
		HexMesh,
		PolyMesh,	// free form mesh
		Line
	};

	public enum HAlign {
		Left,
		Center,
		Right
	};

	public enum VAlign {
		Top,
		Center,
		Bottom
	};

	public enum ShadowMode {
		NoShadows,
		ShadowMap,
		SoftShadowMap
	};

	public enum TextureFormat {
		RGB,
		BGR,
		RGBA,
		BGRA,
		LUMINANCE
	};

	// Right hand rule axis enum
	public enum Axis {
		X = 0,
		Y = 1,
		Z = 2,
		NEG_X = 3,
		NEG_Y = 4,
		NEG_Z = 5,
		UNKNOWN = 6
	};


	// HELPER CLASSES

	// DATA structures
	public class Vec2<T> {
		/// <summary>
		/// Components live in a private array of length 2. The parameterless form leaves both at
		/// default(T), which is 0 for numeric types.
		/// </summary>
		public Vec2() {
			mVec = new T[2];
		}

		public Vec2( T x, T y ) {
			mVec = new T[2];

			X = x;
			Y = y;
		}

		/// <summary>
		/// This copies the values into a fresh array, so the new vector never shares storage with
		/// the source.
		/// </summary>
		public Vec2( Vec2<T> vec ) {
			mVec = new T[2];

			mVec[0] = vec.X;
			mVec[1] = vec.Y;
		}

		public T X {
			get { return mVec[0]; }
			set { mVec[0] = value; }
		}

		public T Y {
			get { return mVec[1]; }
			set { mVec[1] = value; }
		}

		public void Set( T x, T y ) {
			X = x;
			Y = y;
		}

		public override string ToString() {
			return ( X.ToString() + ", " + Y.ToString() );
		}

		private T[] mVec;
	};

	/// <summary>
	/// This is a three-component vector backed by a private array. A new instance starts at
	/// default(T) in every slot.
	/// </summary>
	public class Vec3<T> {
		public Vec3() {
			mVec = new T[3];
		}

		public Vec3( T x, T y, T z ) {
			mVec = new T[3];

			X = x;
			Y = y;
			Z = z;
		}

		/// <summary>
		/// This is a component-wise copy into new storage, and several copy constructors rely on it
		/// to avoid aliasing.
		/// </summary>
		public Vec3( Vec3<T> vec ) {
			mVec = new T[3];

			mVec[0] = vec.X;
			mVec[1] = vec.Y;
			mVec[2] = vec.Z;
		}

		public T X {
			get { return mVec[0]; }
			set { mVec[0] = value; }
		}

		public T Y {
			get { return mVec[1]; }
			set { mVec[1] = value; }
		}

		public T Z {
			get { return mVec[2]; }
			set { mVec[2] = value; }
		}

		public void Set( T x, T y, T z ) {
			X = x;
			Y = y;
			Z = z;
		}

		public override string ToString() {
			return ( X.ToString() + ", " + Y.ToString() + ", " + Z.ToString() );
		}

		private T[] mVec;
	};

	/// <summary>
	/// This is a four-component vector. Color builds on it, and GraphicsObject.Rotation uses it
	/// with the default all-zero value.
	/// </summary>
	public class Vec4<T> {
		public Vec4() {
			mVec = new T[4];
		}

		public Vec4( T x, T y, T z, T w ) {
			mVec = new T[4];

			X = x;
			Y = y;
			Z = z;
			W = w;
		}

		public Vec4( Vec4<T> vec ) {
			mVec = new T[4];

			mVec[0] = vec.X;
			mVec[1] = vec.Y;
			mVec[2] = vec.Z;
			mVec[3] = vec.W;
		}

		public T X {
			get { return mVec[0]; }
			set { mVec[0] = value; }
		}

		public T Y {
			get { return mVec[1]; }
			set { mVec[1] = value; }
		}

		public T Z {
			get { return mVec[2]; }
			set { mVec[2] = value; }
		}

		public T W {
			get { return mVec[3]; }
			set { mVec[3] = value; }
		}

		public void Set( T x, T y, T z, T w ) {
			X = x;
			Y = y;
			Z = z;
			W = w;
		}

		public override string ToString() {
			return ( X.ToString() + ", " + Y.ToString() + ", " + Z.ToString() + ", " + W.ToString() );
		}

		private T[] mVec;
	};

	/// <summary>
	/// Colour components map onto the vector slots in order: R is X, G is Y, B is Z and A is W. The
	/// default constructor gives opaque white (1, 1, 1, 1).
	/// </summary>
	public class Color : Vec4<float> {
		public Color() {
			// The double literals select the four-argument double overload, which narrows each
			// value to float.
			Set( 1.0, 1.0, 1.0, 1.0 );
		}
		public Color( float r, float g, float b ) {
			// The literal 1.0 is a double, so this calls the four-argument double overload rather
			// than recursing. The alpha channel ends up 1.
			Set( r, g, b, 1.0 );
		}

		public Color( double r, double g, double b ) {
			Set( r, g, b );
		}

		public Color( float r, float g, float b, float a ) {
			Set( r, g, b, a );
		}

		public Color( double r, double g, double b, double a ) {
			Set( r, g, b, a );
		}

		/// <summary>
		/// This copies the four components into this colour's own storage, so later edits to either
		/// colour do not affect the other.
		/// </summary>
		public Color( Color color ) {
			Set( color.R, color.G, color.B, color.A );
		}

		public float R {
			get { return X; }
			set { X = value; }
		}

		public float G {
			get { return Y; }
			set { Y = value; }
		}

		public float B {
			get { return Z; }
			set { Z = value; }
		}

		public float A {
			get { return W; }
			set { W = value; }
		}

		public void Set( float r, float g, float b ) {
			Set( r, g, b, 1.0 );
		}

		/// <summary>
		/// The three-argument forms always reset alpha to fully opaque, discarding any alpha the
		/// colour already had.
		/// </summary>
		public void Set( double r, double g, double b ) {
			R = Convert.ToSingle( r );
			G = Convert.ToSingle( g );
			B = Convert.ToSingle( b );
			A = (float)1.0;
		}

		public void Set( double r, double g, double b, double a ) {
			R = Convert.ToSingle( r );
			G = Convert.ToSingle( g );
			B = Convert.ToSingle( b );
			A = Convert.ToSingle( a );
		}

		public override string ToString() {
			return ( R.ToString() + ", " + G.ToString() + ", " + B.ToString() + ", " + A.ToString() );
		}
	}

	/// <summary>
	/// A class that provides storage for image data
	/// </summary>
	public class TextureImage {
		public TextureImage( int width, int height, TextureFormat format ) {
		}
	}

	/* GRAPHICS OBJECTS */

	public class Util {

		/// <summary>
		/// Absolute tolerance of 1e-5, used so that off-axis components with rounding noise still
		/// count as zero.
		/// </summary>
		protected static bool compareIsClose(double a, double b) {
			double eps = 0.00001;

			return(Math.Abs(a - b) < eps);
		}
		/// <summary>
		/// The vector maps to an axis only when exactly one component is nonzero, and its sign
		/// picks the positive or NEG_ axis. For example, (2, 0.000001, 0) gives X and (0, -3, 0)
		/// gives NEG_Y. The zero vector, or any vector with two non-negligible components, throws.
		/// </summary>
		public static Axis Vec3ToAxisEnum( Vec3<double> vec ) {
			// Only the off-axis components use the tolerance. The main component is a plain sign
			// test, so 1e-9 along X with zeros elsewhere still gives X.
			if( vec.X > 0 && compareIsClose( vec.Y, 0 ) && compareIsClose( vec.Z, 0 ) ) {
				return Axis.X;
			}
			else if( vec.Y > 0 && compareIsClose( vec.X, 0 ) && compareIsClose( vec.Z, 0 ) ) {
				return Axis.Y;
			}
			else if( vec.Z > 0 && compareIsClose( vec.X, 0 ) && compareIsClose( vec.Y, 0 ) ) {
				return Axis.Z;
			}
			else if( vec.X < 0 && compareIsClose( vec.Y, 0 ) && compareIsClose( vec.Z, 0 ) ) {
				return Axis.NEG_X;
			}
			else if( vec.Y < 0 && compareIsClose( vec.X, 0 ) && compareIsClose( vec.Z, 0 ) ) {
				return Axis.NEG_Y;
			}
			else if( vec.Z < 0 && compareIsClose( vec.X, 0 ) && compareIsClose( vec.Y, 0 ) ) {
				return Axis.NEG_Z;
			}
			else {
				throw new Exception( "Can't convert vector to Enum: " + vec.X + ", " + vec.Y + ", " + vec.Z);
			}
		}

		/// <summary>
		/// Integer version of the same mapping with exact zero tests. (0,0,0) and diagonals such as
		/// (1,1,0) throw.
		/// </summary>
		public static Axis Vec3ToAxisEnum( Vec3<int> vec ) {
			if( vec.X > 0 && vec.Y == 0 && vec.Z == 0 ) {
				return Axis.X;
			}
			else if( vec.Y > 0 && vec.X == 0 && vec.Z == 0 ) {
				return Axis.Y;
			}
			else if( vec.Z > 0 && vec.X == 0 && vec.Y == 0 ) {
				return Axis.Z;
			}
			else if( vec.X < 0 && vec.Y == 0 && vec.Z == 0 ) {
				return Axis.NEG_X;
			}
			else if( vec.Y < 0 && vec.X == 0 && vec.Z == 0 ) {
				return Axis.NEG_Y;
			}
			else if( vec.Z < 0 && vec.X == 0 && vec.Y == 0 ) {
				return Axis.NEG_Z;
			}
			else {
				throw new Exception( "Can't convert vector to Enum: " + vec.X + ", " + vec.Y + ", " + vec.Z);
			}
		}
	}

	// Base class, albeit an interface one, for all graphics objects
	public class GraphicsObject : IComparable {

		/// <summary>
		/// InitVars is virtual and runs here, before any derived constructor body. A subclass
		/// override therefore sets its own defaults first, and the derived constructor can then
		/// overwrite them.
		/// </summary>
		public GraphicsObject() {
			mType = GraphicsObjectType.None;
			mTextFaces = AlignFaces.None;
			InitVars();
		}

		/// <summary>
		/// This copy path does not call InitVars, so every field, including those in subclasses,
		/// must be copied explicitly. Vectors and colours are cloned, but the child list is a new
		/// list holding the same child objects.
		/// </summary>
		public GraphicsObject( GraphicsObject obj ) {
			mType = obj.Type;
			mTextFaces = obj.TextFaces;

			mScale = new Vec3<double>( obj.Scale );
			mTranslation = new Vec3<double>( obj.Translation );
			mRotation = new Vec4<double>( obj.Rotation );
			mColor = new Color( obj.Color );
			mScribeColor = new Color( obj.ScribeColor );
			mName = obj.Name;

			mScribe = obj.Scribe;

			mSelectable = obj.Selectable;
			mSortTransparent = obj.SortTransparent;

			if( obj.mChildren != null )
				mChildren = new ArrayList( obj.mChildren );
		}

		public GraphicsObjectType Type {
			get { return mType; }
		}

		public string Name {
			get { return mName; }
			set { mName = value; }
		}

		/// <summary>
		/// The setter stores the caller's instance without copying it. Changing that vector
		/// afterwards changes this object's scale.
		/// </summary>
		public Vec3<double> Scale {
			get { return mScale; }
			set { mScale = value; }
		}

		public Vec3<double> Translation {
			get { return mTranslation; }
			set { mTranslation = value; }
		}

		public Vec4<double> Rotation {
			get { return mRotation; }
			set { mRotation = value; }
		}

		public Color Color {
			get { return mColor; }
			set { mColor = value; }
		}

		/// <summary>
		/// Children are created lazily, so a missing list reads as zero children.
		/// </summary>
		public int ChildCount {
			get { return (mChildren==null)? 0 : mChildren.Count; }
		}

		public bool Scribe {
			get { return mScribe; }
			set { mScribe = value; }
		}

		public Color ScribeColor {
			get { return mScribeColor; }
			set { mScribeColor = value; }
		}

		public bool Selectable {
			get { return mSelectable; }
			set { mSelectable = value; }
		}

		public AlignFaces TextFaces {
			get { return mTextFaces; }
			set { mTextFaces = value; }
		}

		public bool SortTransparent {
			get { return mSortTransparent; }
			set { mSortTransparent = value; }
		}

		/// <summary>
		/// This creates the child list on first use. Duplicates and null are appended as given.
		/// </summary>
		public void AddChild( GraphicsObject go ) {
			if( mChildren == null ) 
				mChildren = new ArrayList();
			mChildren.Add( go );
		}
		/// <summary>
		/// An out-of-range index, or an object with no children, returns null instead of throwing.
		/// </summary>
		public GraphicsObject GetChild( int index ) {
			if( index < 0 || mChildren == null || index >= mChildren.Count )
				return null;
			return (GraphicsObject)mChildren[index];
		}

		// reset all members to default values (doesn't change type)
		protected virtual void InitVars() {
			mScale = new Vec3<double>( 1.0, 1.0, 1.0 );
			mTranslation = new Vec3<double>();
			mRotation = new Vec4<double>();
			mColor = new Color();

			mScribeColor = new Color(0.0,0.0,0.0);

			mName = string.Empty;

			mScribe = false;
			mSelectable = true;
			mSortTransparent = true;
		}

		public int CompareTo(object obj) {
			throw new NotImplementedException();
		}

		protected GraphicsObjectType mType;
		protected Vec3<double> mScale;
		protected Vec3<double> mTranslation;
		protected Vec4<double> mRotation;
		protected Color mColor;

		// Scribable Members
		// should only apply to base GraphicsObject taking it from everything
		// is more efficient this way too
		// additional members for scribbling
		protected Color mScribeColor;
		protected string mName;
		protected ArrayList mChildren;
		protected bool mScribe;
		protected bool mSelectable;
		protected AlignFaces mTextFaces;
		protected bool mSortTransparent;
	};

	// Graphics Objects for export
	public class FileObject : GraphicsObject {
		/// <summary>
		/// Chains to the parameterless base constructor, so InitVars defaults apply before the type
		/// becomes File.
		/// </summary>
		public FileObject( string filename ) {
			mType = GraphicsObjectType.File;
			mFilename = filename;
		}
		public FileObject( FileObject obj ) 
			: base( obj ) {
				mFilename = obj.Filename;
		}
		public string Filename {
			get { return mFilename; }
		}

		protected string mFilename;
	};

	/// <summary>
	/// BoxObject is a GUI interface class representing an axis aligned box
	/// </summary>
	public class BoxObject : GraphicsObject {

		/// <summary>
		/// BoxObject() is the simplet constructs the class with no input
		/// </summary>
		public BoxObject() {
			mType = GraphicsObjectType.Box;
			mHiddenFaces = AlignFaces.None;
			mReverseNormals = false;
			mSize = new Vec3<double>( 1.0, 1.0, 1.0 );
		}

		/// <summary>
		/// BoxObject(Vec3<double>) takes a side size vector
		/// </summary>
		public BoxObject( Vec3<double> size ) {
			mType = GraphicsObjectType.Box;
			mSize = new Vec3<double>(size);
		}

		/// <summary>
		/// BoxObject(double, double, double) takes 3 side sizes as args
		/// </summary>
		public BoxObject( double xsize, double ysize, double zsize ) {
			mType = GraphicsObjectType.Box;
			mSize = new Vec3<double>( xsize, ysize, zsize);
		}

		/// <summary>
		/// BoxObject(BoxObject) this is the copy constructor clones values
		/// </summary>
		/// <param name="obj"></param>
		public BoxObject( BoxObject obj ) 
			: base( obj ) {
			mSize = new Vec3<double>( obj.Size );
			mHiddenFaces = obj.HiddenFaces;
			mReverseNormals = obj.ReverseNormals;
		}

		public Vec3<double> Size {
			get { return mSize; }
			set { mSize = value; }
		}

		public AlignFaces HiddenFaces {
			get { return mHiddenFaces; }
			set { mHiddenFaces = value; }
		}

		public bool ReverseNormals {
			get { return mReverseNormals; }
			set { mReverseNormals = value; }
		}

		protected Vec3<double> mSize;
		protected AlignFaces mHiddenFaces;
		protected bool mReverseNormals;
	};

	public class FrameObject : BoxObject {
		public FrameObject() 
			: base() {
				mType = GraphicsObjectType.Frame;
		}

		public FrameObject( FrameObject obj ) 
			: base( obj ) {
			mMargin = obj.Margin;
		}

		public double Margin {
			get { return mMargin; }
			set { mMargin = value; }
		}

		/// <summary>
		/// This runs from the base constructor, giving every new frame a margin of 0.1 before the
		/// FrameObject constructor sets the type to Frame.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();
			mMargin = 0.1;
		}

		protected double mMargin;
	}

	// CylinderObject
	//
	// is the most versatile of all the GUI classes.  It can be used to create
	// arrows, capsules, normal cylinders, cones(by setting the radius)
	//
	// NOTE: The class cylinder can create a cone (of length l and radius r) by
	// setting the mRadius = (0, r) ... where r>0.  The radius will act like that
	// of a cone for ANY length object.
	//
	// The class derived from it; ArrowObject creates arrows.

	public class CylinderObject : GraphicsObject {
		public CylinderObject () {
			mType = GraphicsObjectType.Cylinder;
		}

		/// <summary>
		/// The properties assign after InitVars has run, so these values replace the defaults.
		/// </summary>
		public CylinderObject( double length, double radius ) {
			mType = GraphicsObjectType.Cylinder;

			Length = length;
			Radius = radius;
		}

		public CylinderObject( CylinderObject obj ) 
			: base( obj ) {
			mLength = obj.Length;
			mRadius = obj.Radius;
			mAxis = obj.Axis;
		}

		public double Length {
			get { return mLength; }
			set { mLength = value; }
		}

		public double Radius {
			get { return mRadius; }
			set { mRadius = value; }
		}

		public Axis Axis {
			get { return mAxis; }
			set { mAxis = value; }
		}

		/// <summary>
		/// The defaults are length 1 and radius 0.5 along +Z. Subclasses (capsule, cone and arrow)
		/// inherit them, because the base constructor runs this override.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();
			mDirection = new Vec3<double>(0.0, 0.0, 1.0);
			mLength = 1.0;
			mRadius = 0.5;

			mAxis = Axis.Z;
		}

		protected Vec3<double> mDirection;
		protected double mLength;
		protected double mRadius;
		protected Axis mAxis;
	}

	/// <summary>
	/// LineObject is a GUI interface class representing an arbitrary line.
	/// </summary>
	public class LineObject : GraphicsObject {
		public LineObject() {
			mType = GraphicsObjectType.Line;
		}

		public LineObject( Vec3<double> startPt, Vec3<double> endPt ) {
			mType = GraphicsObjectType.Line;

			StartPoint = startPt;
			EndPoint = endPt;
		}

		public LineObject( double x1, double y1, double z1,
			double x2, double y2, double z2 ) {
				mType = GraphicsObjectType.Line;

				X1 = x1;
				Y1 = y1;
				Z1 = z1;

				X2 = x2;
				Y2 = y2;
				Z2 = z2;
		}

		public LineObject( LineObject obj ) 
			: base( obj ) {
			mStartPoint = ( obj.StartPoint == null ) ? null : new Vec3<double>( obj.StartPoint );
			mEndpoint = ( obj.EndPoint == null ) ? null : new Vec3<double>( obj.EndPoint );
			mAxis = obj.Axis;
			mWidth = obj.LineWidth;
			mX1 = obj.X1; mY1 = obj.Y1; mZ1 = obj.Z1;
			mX2 = obj.X2; mY2 = obj.Y2; mZ2 = obj.Z2;
		}

		public double X1 {
			get { return mX1; }
			set { mX1 = value; }
		}
		public double Y1 {
			get { return mY1; }
			set { mY1 = value; }
		}
		public double Z1 {
			get { return mZ1; }
			set { mZ1 = value; }
		}
		public double X2 {
			get { return mX2; }
			set { mX2 = value; }
		}
		public double Y2 {
			get { return mY2; }
			set { mY2 = value; }
		}
		public double Z2 {
			get { return mZ2; }
			set { mZ2 = value; }
		}

		public Vec3<double> StartPoint {
			get { return mStartPoint; }
			set { mStartPoint = value; }
		}
		public Vec3<double> EndPoint {
			get { return mEndpoint; }
			set { mEndpoint = value; }
		}

		public double LineWidth {
			get { return mWidth; }
			set { mWidth = value; }
		}

		public Axis Axis {
			get { return mAxis; }
			set { mAxis = value; }
		}

		/// <summary>
		/// Only the direction and axis get defaults. The endpoints stay null until assigned, and
		/// the six scalar coordinates stay 0.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();

			mDirection = new Vec3<double>(0.0, 0.0, 1.0);

			mAxis = Axis.Z;
		}

		protected Vec3<double> mDirection;
		protected Vec3<double> mStartPoint;
		protected Vec3<double> mEndpoint;
		protected double mWidth;
		protected Axis mAxis;

		protected double mX1;
		protected double mY1;
		protected double mZ1;

		protected double mX2;
		protected double mY2;
		protected double mZ2;
	}

	// CapsuleObject is essentially just a cylinder with 2 end caps.
	public class CapsuleObject : CylinderObject {
		public CapsuleObject() {
			mType = GraphicsObjectType.Capsule;
		}

		public CapsuleObject( double length, double radius ) {
			mType = GraphicsObjectType.Capsule;

			Length = length;
			Radius = radius;
		}

		public CapsuleObject( CapsuleObject obj ) 
			: base( obj ) {
			// nothing to add really it's the same as a cylinder
		}
	}


	// ConeObject is essentially a cylinder whose radius is at least one endpoint
	//  is zero.  For the sake of convenience it's easier to include a domain
	//  that sets that up.
	public class ConeObject : CylinderObject {
		public ConeObject() {
			mType = GraphicsObjectType.Cone;
		}

		public ConeObject( double length, double radius ) {
			mType = GraphicsObjectType.Cone;

			Length = length;
			Radius = radius;
		}

		public ConeObject( ConeObject obj ) 
			: base( obj ) {
		}
	}

	// ArrowObject is a specialized type of Cylinder. It has a distinct geometry at 
	// one end of it. It is the most useful as a vector point representation,
	// hence the name Arrow.
	public class ArrowObject : CylinderObject {
		public ArrowObject() {
			mType = GraphicsObjectType.Arrow;
		}

		public ArrowObject( double length, double radius ) {
			mType = GraphicsObjectType.Arrow;

			Length = length;
			Radius = radius;
		}

		public ArrowObject( ArrowObject obj ) 
			: base( obj ) {
			mTipRadius = obj.TipRadius;
			mRatio = obj.TipToTailRatio;
		}

		/// <summary>
		/// The base cylinder defaults run first, then the tip defaults: tip radius 0.75 and
		/// tip-to-tail ratio 0.35.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();

			mTipRadius = 0.75;
			mRatio = 0.35;
		}

		public double TipRadius {
			get { return mTipRadius; }
			set { mTipRadius = value; }
		}

		public double TipToTailRatio {
			get { return mRatio; }
			set { mRatio = value; }
		}

		protected double mTipRadius;
		protected double mRatio;
	}


	// SphereGraphicsObject -> S is a class that is represented in the graphics
	// engine as a spherical object centered at 0,0,0 (mTranslation can be used
	// to 
	// move it relative to other objects, this is for convenience)
	public class SphereObject : GraphicsObject {
		public SphereObject() {
			mType = GraphicsObjectType.Sphere;
		}
		public SphereObject( double length, double radius ) {
			mType = GraphicsObjectType.Sphere;
			Radius = radius;
		}
		public SphereObject( SphereObject obj ) 
			: base( obj ) {
				Radius = obj.Radius;
		}
		public double Radius {
			get { return mRadius; }
			set { mRadius = value; }
		}
		/// <summary>
		/// The default radius is 0.5, matching the cylinder default.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();
			mRadius = 0.5;
		}
		protected double mRadius;
	}

	// PlaneObject is a general purpose 2D primitive for graphing data
	// the class has  lightweight GraphicsObject layer that can be used
	// to specify, positioning surface orientation and lighting effects
	//
	// The class is an axis aligned plane, so for use in floor, its recommended
	// mNormal = (0,1,0) and mSizeY = 0.0
	//
	// SEE GRID
	public class PlaneObject : GraphicsObject {

		public PlaneObject() {
			mType = GraphicsObjectType.Plane;
		}

		public PlaneObject( PlaneObject obj ) 
			: base( obj ) {
				mXSize = obj.SizeX;
				mYSize = obj.SizeY;
				mZSize = obj.SizeZ;

				mFilled = obj.Filled;
				mLineColor = new Color( obj.LineColor );
				mNormal = new Vec3<double>( obj.Normal );
				mTwoSided = obj.TwoSided;
				mReverseNormals = obj.ReverseNormals;
		}

		public float SizeX {
			get { return mXSize; }
			set { mXSize = value; }
		}
		public float SizeY {
			get { return mYSize; }
			set { mYSize = value; }
		}
		public float SizeZ {
			get { return mZSize; }
			set { mZSize = value; }
		}

		public Color LineColor {
			get { return mLineColor; }
			set { mLineColor = value; }
		}

		public bool Filled {
			get { return mFilled; }
			set { mFilled = value; }
		}
		public Vec3<double> Normal {
			get { return mNormal; }
			set { mNormal = value; }
		}
		public bool TwoSided {
			get { return mTwoSided; }
			set { mTwoSided = value; }
		}
		public bool ReverseNormals {
			get { return mReverseNormals; }
			set { mReverseNormals = value; }
		}

		/// <summary>
		/// The default is a 1 by 1 plane in X and Z with zero Y extent, facing +Y, unfilled and
		/// two-sided.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();
			mNormal = new Vec3<double>(0.0, 1.0, 0.0);
			mXSize = 1.0f;
			mYSize = 0.0f;
			mZSize = 1.0f;		// zero sized things aren't rendered
			mLineColor = new Color();

			mFilled = false;
			mTwoSided = true;
			mReverseNormals = false;
		}

		protected float mXSize;
		protected float mYSize;
		protected float mZSize;

		protected bool mFilled;
		protected Color mLineColor;
		protected Vec3<double> mNormal;
		bool mTwoSided;
		bool mReverseNormals;
	}

	// GridObject is the grid on top of a plane, a graphics object with a plane
	// normal, and spacing params.
	public class GridObject : PlaneObject {
		public GridObject() {
			mType = GraphicsObjectType.Grid;
		}

		public GridObject( GridObject obj ) 
			: base( obj ) {
				mXSpacing = obj.SpacingX;
				mYSpacing = obj.SpacingY;
				mZSpacing = obj.SpacingZ;

				mXOffset = obj.OffsetX;
				mYOffset = obj.OffsetY;
				mZOffset = obj.OffsetZ;
		}

		public float SpacingX {
			get { return mXSpacing; }
			set { mXSpacing = value; }
		}
		public float SpacingZ {
			get { return mZSpacing; }
			set { mZSpacing = value; }
		}

		public float OffsetX {
			get { return mXOffset; }
			set { mXOffset = value; }
		}

		public float OffsetZ {
			get { return mZOffset; }
			set { mZOffset = value; }
		}

		public float SpacingY {
			get { return mYSpacing; }
			set { mYSpacing = value; }
		}
		public float OffsetY {
			get { return mYOffset; }
			set { mYOffset = value; }
		}


		/// <summary>
		/// The defaults are 0.1 grid spacing in X and Z, none in Y, and no offsets. This suits the
		/// default plane, which lies flat in X and Z.
		/// </summary>
		protected override void InitVars() {
			base.InitVars();

			SpacingX = 0.1f;
			SpacingY = 0.0f;
			SpacingZ = 0.1f;

			OffsetX = 0.0f;
			OffsetY = 0.0f;
			OffsetZ = 0.0f;
		}

		protected float mXSpacing;
		protected float mYSpacing;
		protected float mZSpacing;
		protected float mXOffset;
		protected float mYOffset;
		protected float mZOffset;
	}

	// PolygonObject this is a different type of a graphics object in that it takes
	// a set of vertices relative to a default plane orientation.  It is the most 
	// flexible of create all shaped objects and is most similar to PolyMesh in how
	// it requires hooks to the engine to create more complext geometry.
	public class PolygonObject : GraphicsObject {
		/// <summary>
		/// The vertex list is created here, and the base constructor has already run InitVars, so
		/// Length is 1 and Axis is Y at this point.
		/// </summary>
		public PolygonObject() {
			mVertices = new ArrayList();
			mType = GraphicsObjectType.Polygon;
		}

		public PolygonObject( PolygonObject obj ) 
			: base( obj ) {
				// The new list holds the same Vec2 instances, so editing a vertex through either
				// polygon affects both.
				mVertices = new ArrayList( obj.mVertices );
				mLength = obj.mLength;
				mAxis = obj.mAxis;
		}

		public void AddVertex( Vec2<float> vert ) {
			mVertices.Add( vert );
		}

		/// <summary>
		/// An out-of-range index returns null.
		/// </summary>
		public Vec2<float> GetVertex( int index ) {
			if( index < 0 || index >= mVertices.Count ) return null;
			return (Vec2<float>)mVertices[index];
		}

		public int VertexCount {
			get { return mVertices.Count; }
		}

		public float Length {
			get { return mLength; }
			set { mLength = value; }
		}

		public Axis Axis {
			get { return mAxis; }
			set { mAxis = value; }
		}

		protected override void InitVars() {
			base.InitVars();

			mLength = 1.0f;
			mAxis = Axis.Y;
		}

		protected ArrayList mVertices;
		protected float mLength;
		protected Axis mAxis;
	}
}
