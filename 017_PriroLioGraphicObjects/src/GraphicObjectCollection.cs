using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Microsoft.VisualBasic.CompilerServices;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public class GraphicObjectCollection :
        System.Collections.CollectionBase
    {
        protected int m_HorizRes;
        protected int m_VertRes;

        /// <summary>
        /// Used by auto-sized pictures as the target DPI; both resolutions start at 72 in every
        /// constructor.
        /// </summary>
        public int HorizontalResolution
        {
            get { return m_HorizRes; }
            set { m_HorizRes = value; }
        }

        public int VerticalResolution
        {
            get { return m_VertRes; }
            set { m_VertRes = value; }
        }

        public GraphicObject this[int index]
        {
            // An index out of range returns null instead of throwing, so callers must check the
            // result.
            get
            {
                GraphicObject returnedGraphic = null;

                try
                {
                    returnedGraphic = (GraphicObject) this.List[index];
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    returnedGraphic = null;

                    ProjectData.ClearProjectError();
                }
                
                return returnedGraphic;
            }

            set { this.List[index] = value; }
        }

        private GraphicObject[] selob;

            /// <summary>
            /// Outlines one shape at the given zoom. The pen width is divided by Scale so the
            /// outline stays about 3 pixels wide: at Scale 2 the pen is 1.5 units.
            /// </summary>
            public void DrawSelectedObject(Graphics g, GraphicObject selectedObject, float Scale)
            {
            System.Drawing.Drawing2D.GraphicsContainer containerSel =
            g.BeginContainer();

            // Zoom is appended after any transform the caller already set.
            g.ScaleTransform(Scale, Scale, MatrixOrder.Append);

            // Container for document
            System.Drawing.Drawing2D.GraphicsContainer container = g.BeginContainer();

            // Maintain pen width regardless of zoom factor,
            // so scale by scrollbar value.
            // NOTE: Dont use g.pagescale because this causes
            // control point rectangles to expand and contract
            // also, this interferes with the programmatic resizing
            // implemented during the resize
            g.PageUnit = GraphicsUnit.Pixel;

            // Draw select object
            if (selectedObject != null)
            {
                // These two brushes are made but not used for drawing here.
                HatchBrush selectionBrush = new HatchBrush(
                    HatchStyle.ForwardDiagonal,
                    System.Drawing.Color.Black,
                    System.Drawing.Color.White);

                Pen selectionPen = new Pen(
                            Color.FromKnownColor(KnownColor.HotTrack));

                SolidBrush selectionBrushTranslucent =
                    new SolidBrush(Color.FromArgb(128,
                        Color.LightSeaGreen.R,
                        Color.LightGray.G,
                        Color.LightGray.B));

                selectionPen.DashStyle = DashStyle.Solid;
                selectionPen.Width = (float)(3.0 / Scale);
                selectionPen.Color = Color.Black;

                // Rotates about the shape's top-left corner, matching Draw and HitTest, so the
                // outline lies over the shape.
                if (selectedObject.Rotation != 0)
                {
                        Matrix myMatrix = g.Transform;

                        myMatrix.RotateAt(
                            selectedObject.Rotation,
                            new PointF((float)selectedObject.X, (float)selectedObject.Y),
                            MatrixOrder.Append);

                        g.Transform = myMatrix;
                }

                // Polygon, then circle, then rectangle: only the first matching shape kind is
                // outlined. Shapes of type SELECT or SELECT2 get no rectangle.
                if (selectedObject.polygon)
                {
                    g.DrawPolygon(selectionPen, selectedObject.pts);
                }
                else if (selectedObject.circle)
                {
                    g.DrawEllipse(
                        selectionPen,
                        new RectangleF(
                                (float)selectedObject.X,
                                (float)selectedObject.Y,
                                (float)selectedObject.Width,
                                (float)selectedObject.Height));

                }
                else if (selectedObject.Type != "SELECT2" && selectedObject.Type != "SELECT")
                {
                    g.DrawRectangles(
                        selectionPen,
                        new RectangleF[] { new RectangleF((float)selectedObject.X,
                                (float)selectedObject.Y,
                                (float)selectedObject.Width,
                                (float)selectedObject.Height)});
                }

                // A line has zero width or height, so its outline would be flat; a 4-unit-wide
                // band centred on the line is drawn instead.
                if (selectedObject.line == true)
                {
                    if (selectedObject.Width == 0)
                    {
                        g.DrawRectangle(
                        selectionPen,
                        checked(new Rectangle((int)Math.Round(selectedObject.X - 2), (int)Math.Round(selectedObject.Y), 4, (int)Math.Round(selectedObject.Height))));
                    }

                    if (selectedObject.Height == 0)
                    {
                        g.DrawRectangle(
                        selectionPen,
                        checked(new Rectangle((int)Math.Round(selectedObject.X), (int)Math.Round(selectedObject.Y - 2), (int)Math.Round(selectedObject.Width), 4)));
                    }
                }
            }

            // pop container for document
            g.EndContainer(container);

            // Pop global graphics container
            g.EndContainer(containerSel);
        }


        /// <summary>
        /// Draws every shape in list order, so later shapes cover earlier ones. Units are pixels
        /// scaled by Scale (the zoom), and the caller's transform is restored afterwards.
        /// </summary>
        public void DrawObjects(Graphics g, float Scale)
        {
            // Save transformation matrix
            Matrix myMatrix = g.Transform;

            // Begin container
            System.Drawing.Drawing2D.GraphicsContainer graphicsContainer =
                g.BeginContainer();

            // Pixels, as in DrawSelectedObject: one unit is Scale pixels, so the outline lies over
            // the shape. (Mono's GDI+ drops an Inch page unit inside each shape's own container.)
            g.PageUnit = GraphicsUnit.Pixel;

            // Scale all subsequent container graphic
            // positions by drawScale factor
            g.ScaleTransform(Scale, Scale);
                // Now draw the graphic with (0, 0) reference
                // to the document container. This call
                // repeats for all other graphic objects.
            
            if ((this.InnerList != null) && this.InnerList.Count > 0)
            {
                // Draw graphic objects in the list
                for (int i = 0; i <= this.InnerList.Count - 1; i++)
                {
                    ((GraphicObject) this.InnerList[i]).Draw(g);
                }
            }

            // End container for document
            g.EndContainer(graphicsContainer);

            // Restore transformation matrix
            g.Transform = myMatrix;
        }

        /// <summary>
        /// Draws all of the objects in the graphics document for printing.
        /// </summary>
        /// <param name="g">The graphics object to draw the objects to.</param>
        public void PrintObjects(Graphics g)
        {
            // All printer graphics operations use
            // pixel coordinates.
            g.PageUnit = GraphicsUnit.Pixel;

            // A check is made to see whether any objects
            // exist first. Then the graphics tree is moved
            // through to draw the graphic objects.
            if ((this.InnerList != null) && (this.InnerList.Count > 0))
            {
                // Draw graphic objects in the list
                for (int i = 0; i <= this.InnerList.Count - 1; i++)
                {
                    ((GraphicObject) this.InnerList[i]).Draw(g);
                }
            }
        }

        /// <summary>
        /// Determines whether a there is a graphic at the specified point in the graphics
        /// document.
        /// </summary>
        /// <param name="pt">The point to test.</param>
        /// <returns>The topmost graphic at the point that is not a grid, or null.</returns>
        public GraphicObject FindObjectAtPoint(PointF pt)
        {
            // Searches from the end of the list, which is drawn last and so lies on top, so the
            // visible topmost shape is returned.
            if ((this.InnerList != null) && (this.InnerList.Count > 0))
            {
                for (int i = this.InnerList.Count - 1; i >= 0; i += -1)
                {
                    GraphicObject graphic = (GraphicObject) this.InnerList[i];

                    // Grid shapes of type GRID and BGRID are skipped so a click falls through to
                    // the shapes beneath them.
                    if (graphic.HitTest(pt) && (graphic.Type != "GRID" && graphic.Type != "BGRID") )
                    {
                        return graphic;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Initializes a new instance of the GraphicObjectCollection class.
        /// </summary>
        public GraphicObjectCollection()
        {
            // Default resolution of 72 per inch, used in auto-sizing pictures.
            this.m_HorizRes = 72;
            this.m_VertRes = 72;
        }

        /// <summary>
        /// Initializes a new instance of the GraphicObjectCollection based on another
        /// GraphicObjectCollection.
        /// </summary>
        /// <param name="value">A GraphicObjectCollection from which to initialize the new GraphicObjectCollection.</param>
        public GraphicObjectCollection(GraphicObjectCollection value)
        {
            this.m_HorizRes = 72;
            this.m_VertRes = 72;
            // Adds the same shape objects without copying them; Add points each one's Container at
            // this collection, away from the source.
            this.AddRange(value);
        }

        /// <summary>
        /// Initializes a new instance of the GraphicObjectCollection containing
        /// any array of GraphicObject objects.
        /// </summary>
        /// <param name="value">An array of GraphicObject objects with which to intialize the collection.</param>
        public GraphicObjectCollection(GraphicObject[] value)
        {
            this.m_HorizRes = 72;
            this.m_VertRes = 72;
            this.AddRange(value);
        }

        /// <summary>
        /// Adds a GraphicObject to the end of the GraphicObjectCollection.
        /// </summary>
        /// <param name="value">The GraphicObject to be added to the end of the GraphicObjectCollection.</param>
        /// <returns>The index at which the new element was inserted.</returns>
        public int Add(GraphicObject value)
        {
            // Container is set before adding so that auto-sized pictures can read this
            // collection's resolution when drawn.
            value.Container = this;
            return this.List.Add(value);
        }

        /// <summary>
        /// Copies the elements of an array to the end of the GraphicObjectCollection.
        /// </summary>
        /// <param name="value">An array of type GraphicObject containing the objects to be added to the end of the GraphicObjectCollection.</param>
        public void AddRange(GraphicObject[] value)
        {
            for (int i = 0; i < value.Length; i++)
            {
                this.Add(value[i]);
            }
        }

        /// <summary>
        /// Adds the contents of another GraphicObjectCollection to the end of the collection.
        /// </summary>
        /// <param name="value">A GraphicObjectCollection containing the objects to be added to the end of the GraphicObjectCollection.</param>
        public void AddRange(GraphicObjectCollection value)
        {
            for (int i = 0; i < value.Count; i++)
            {
                this.Add(value[i]);
            }
        }

        /// <summary>
        /// Gets a value indicating whether the GraphicObjectCollection contains the
        /// specified GraphicObject.
        /// </summary>
        /// <param name="value">The GraphicObject to locate in the GraphicObjectCollection.</param>
        /// <returns>true if the GraphicObjectCollection contains the specified object; otherwise, false.</returns>
        public bool Contains(GraphicObject value)
        {
            return this.List.Contains(value);
        }

        /// <summary>
        /// Copies the GraphicObjectCollection values to a one-dimensional array, starting at
        /// the specified index in the array.
        /// </summary>
        /// <param name="array">The one-dimensional array that is the destination of the values copied from GraphicObjectCollection.</param>
        /// <param name="index">The index in array at which copying begins.</param>
        public void CopyTo(GraphicObject[] array, int index)
        {
            this.List.CopyTo(array, index);
        }

        /// <summary>
        /// Gets the index in the GraphicObjectCollection of the specified GraphicObject, if
        /// it exists in the collection.
        /// </summary>
        /// <param name="value">The GraphicObject for which the index is returned.</param>
        /// <returns>
        ///     The index of the specified  GraphicObject. If the GraphicObject doesn't
        ///     exist in the collection, -1 is returned.
        /// </returns>
        public int IndexOf(GraphicObject value)
        {
            return this.List.IndexOf(value);
        }

        /// <summary>
        /// Inserts a GraphicObject into the GraphicObjectCollection at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index where value should be inserted.</param>
        /// <param name="value">The GraphicObject to insert into the GraphicObjectCollection.</param>
        public void Insert(int index, GraphicObject value)
        {
            // Like Add, Insert sets Container so an auto-sized picture can read this
            // collection's resolution when drawn.
            value.Container = this;
            this.List.Insert(index, value);
        }

        /// <summary>
        /// Returns an enumerator that can iterate through the GraphicObjectCollection.
        /// </summary>
        public GraphicObjectEnumerator GetEnumerator()
        {
            return new GraphicObjectEnumerator(this);
        }

        /// <summary>
        /// Removing a shape that is not in the list does nothing; any exception from the list is
        /// swallowed.
        /// </summary>
        public void Remove(GraphicObject value)
        {
            try
            {
                this.List.Remove(value);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Typed enumerator over the collection so foreach yields GraphicObject without a cast; it
        /// wraps the list's own enumerator.
        /// </summary>
        public class GraphicObjectEnumerator : System.Collections.IEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;
            private System.Collections.IEnumerable collection;

            public GraphicObject Current
            {
                get { return (GraphicObject) baseEnumerator.Current; }
            }

            #region IEnumerator Members

            public object IEnumerator_Current
            {
                get { return baseEnumerator.Current; }
            }

            object System.Collections.IEnumerator.Current
            {
                get { return IEnumerator_Current; }
            }

            public GraphicObjectEnumerator(GraphicObjectCollection mappings)
            {
                this.collection = mappings;
                this.baseEnumerator = collection.GetEnumerator();
            }

            bool System.Collections.IEnumerator.MoveNext()
            {
                return IEnumerator_MoveNext();
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public bool IEnumerator_MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            void System.Collections.IEnumerator.Reset()
            {
                IEnumerator_Reset();
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }

            public void IEnumerator_Reset()
            {
                baseEnumerator.Reset();
            }
            #endregion
        }
    }
}
