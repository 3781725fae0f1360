/*
 * Draws slice planes through the room as semi-transparent boxes with a red frame, for three data
 * sets chosen by the strings Pressure, Temprature and Velocity. One shared instance keeps two maps
 * per data set: row number (as a string) to the graphics GUID, and row number to the slice's axis,
 * value and visibility. Callers load the shared fields through setValues, which draws the row
 * directly, or setValuesOne, which also trims extra rows and redraws existing ones. updateEngine
 * later deletes and rebuilds every recorded slice from the stored details.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Utils;
using System.Linq;

namespace Welvoro.CoolSim.Comms
{
    public class SurfacePlot : GeometryBrickComm
    {


        /// <summary>
        /// Per data set, maps each row number to the axis, slice position and visibility last drawn
        /// for it; updateEngineTPV rebuilds slices from these maps.
        /// </summary>
        Dictionary<int, (string Axis, double Value, bool is_visible)> DetailsP = new Dictionary<int, (string Axis , double Value , bool is_visible)>();
        Dictionary<int, (string Axis, double Value, bool is_visible)> DetailsT = new Dictionary<int, (string Axis , double Value , bool is_visible)>();
        Dictionary<int, (string Axis, double Value, bool is_visible)> DetailsV = new Dictionary<int, (string Axis , double Value , bool is_visible)>();

        int i ; // current row
        int maxRow ;
        /// <summary>
        /// Shared state: setValues and setValuesOne overwrite these fields, MakePlotData reads them
        /// and clamps SliceValue in place, and updateEngineTPV reloads Axis, SliceValue and
        /// isVisible for each row, so they hold the last row's values afterwards.
        /// </summary>
        string Datatype;
        string Axis;
        double SliceValue;
        bool isVisible;

        public static SurfacePlot instance ;

        /// <summary>
        /// Creates the instance on first read; the setter ignores the assigned value and always
        /// installs a fresh instance, which drops all recorded GUIDs and details.
        /// </summary>
        public static SurfacePlot getInstance
        {
            get
            {
                if(instance == null)
                {
                    instance =  new SurfacePlot();
                }
                return instance ;

            }
            set
            {
                instance =  new SurfacePlot();
            }
        }

        
        /// <summary>
        /// The box built by the current MakePlotData call; addFrame attaches its frame to this
        /// object.
        /// </summary>
        BoxObject go;
        
        /// <summary>
        /// Per data set, maps each row number as a string to the GUID of that row's slice.
        /// </summary>
        Dictionary <string, string> dictGUIDT = new Dictionary<string, string> ();
        Dictionary <string, string> dictGUIDP = new Dictionary<string, string> ();
        Dictionary <string, string> dictGUIDV = new Dictionary<string, string> ();

        private SurfacePlot() {}  
        
        /// <summary>
        /// Redraws one row: drops its graphic and its GUID entry, then draws it again from the
        /// shared fields. If the map is empty, the row is drawn first so that the lookup finds it;
        /// if the map is non-empty but lacks the row, the lookup throws.
        /// </summary>
        public void UpdatePlotData(int row,  Dictionary<string, string> dictGUID , Dictionary<int , (string Axis , double Value , bool is_visible)> Details)
        {
            
            if (dictGUID.Count == 0)
            {
                MakePlotData(row, dictGUID , Details);

            }
            string fetchedGUID = dictGUID[row.ToString() ?? ""];
            Delete(fetchedGUID);
            dictGUID.Remove(row.ToString() ?? "");

            MakePlotData(row, dictGUID , Details);

        }

        /// <summary>
        /// The engine delete happens only while geometry is active, not being edited and visible;
        /// callers remove their map entry either way.
        /// </summary>
        public void Delete(String GUID)
        {
            
            if ( IsGeometryActive && !IsEditing && this.IsGeometryVisible )
            {
                this.GraphicsEngine.Delete(GUID);
            }

        }
         
        public  void valuesDetails(Dictionary<string, string> dictGUID , Dictionary<int , (string Axis , double Value , bool is_visible)> Details )
        {
            // A non-positive slice value or an empty axis changes nothing.
            if (SliceValue <=0 || Axis=="")
            {
                return ;
            }

            // This general logic make sure we're always storing maxRow object's and no more.
            if(Details.Count > maxRow)
            {
                // Walks down from the top index to maxRow; for example, five stored rows with
                // maxRow 3 delete row 4, then row 3. DeletePlot runs before the ContainsKey check,
                // so each such row needs a GUID entry.
                for(int j = Details.Count - 1 ; j >= maxRow ; j--)
                {
                    DeletePlot(j , dictGUID );

                    if(Details.ContainsKey(j))
                    {
                        Details.Remove(j);
                        dictGUID.Remove(j.ToString() ?? "");

                    }   

                }
            }
            // The last allowed row is created when no rows exist or when every row before it
            // exists, and it is redrawn once the set is full. For example, with maxRow 3, i 2 and
            // rows 0 and 1 stored, the count of 2 equals i, so row 2 is made; the count then
            // reaches 3 and the next branch rebuilds that row.
            if(i+1 == maxRow)
            {
                if (Details.Count == 0 || Details.Count == i)
                {
                    MakePlotData(i, dictGUID, Details);
                    if(Details.ContainsKey(i))
                    {
                        Details.Remove(i);
                    }
                    Details.Add(i , (Axis , SliceValue , isVisible));

                }
                if (Details.Count == maxRow)
                {
                    UpdatePlotData(i , dictGUID , Details);
                    if(Details.ContainsKey(i))
                    {
                        Details.Remove(i);
                    }
                    Details.Add(i , (Axis , SliceValue , isVisible));

                }

            }
            // Rows before the last allowed one are redrawn when they already have a GUID entry,
            // and created otherwise.
            if(i < maxRow - 1 && !dictGUID.ContainsKey(i.ToString()))
            {
                MakePlotData(i, dictGUID, Details);
            }
            else if(i < maxRow - 1)
            {
                UpdatePlotData(i , dictGUID , Details);    
                if(Details.ContainsKey(i))
                {
                    Details.Remove(i);
                }
                Details.Add(i , (Axis , SliceValue , isVisible));

            }
        }

        /// <summary>
        /// Removes a row's graphic and its GUID entry but leaves its Details entry; the lookup
        /// throws if the row has no GUID.
        /// </summary>
        public  void DeletePlot(int row , Dictionary<string , string > dictGUID )
        {
            string fetchedGUID = dictGUID[row.ToString() ?? ""];
            Delete(fetchedGUID);
            dictGUID.Remove(row.ToString() ?? "");
        }

        // Creating the new plot, with surface 
        public void MakePlotData(int row , Dictionary<string, string> dictGUID , Dictionary<int , (string Axis , double Value , bool is_visible)> Details)
        {
            
            // Generating Surface plarter
            go = new BoxObject();
            go.Selectable = false;

            // Generating Backdrop plane

            Room room = ((CoolSimDoc)this.CurrentContext.CurrentRootDocument).GetRoom();
            go.Color = new Welvoro.Graphics.Base.Color(0.22,0.886,0.255,0.5);
            // The slice is a zero-thickness box that spans the room across the chosen axis, is
            // centred on the other two axes and sits at SliceValue. The position is clamped to the
            // room size and written back to SliceValue, so Details stores the clamped value.
            double roomX = (double)room.Size.X.Value;
            double roomY = (double)room.Size.Y.Value;
            double roomZ = (double)room.Size.Z.Value;
            go.Name = "plane1";
            
            if(Axis == "X"){
                if(SliceValue > roomX )
                    SliceValue = roomX ;

                go.Size.Set( 0 , roomY , roomZ );
                go.Translation.Set(SliceValue , roomY/2 , roomZ/2);
                addFrame( SliceValue , roomY/2 , roomZ/2  , 0 , roomY , roomZ );
            }

            if(Axis == "Y"){
                // With a ceiling return, the Y limit grows by the return plenum height; for
                // example, a room height of 3 and a plenum of 0.6 allow Y slices up to 3.6.
                if (room.CeilingReturn)
                    roomY = (double)room.Size.Y.Value + (double)room.ReturnPlenumHeight.Value;

                if(SliceValue > roomY )
                    SliceValue = roomY ;

                go.Size.Set( roomX , 0 , roomZ );
                go.Translation.Set(roomX/2 , SliceValue , roomZ/2 );
                addFrame( roomX/2 , SliceValue , roomZ/2  , roomX , 0 , roomZ );
            }
            if(Axis == "Z"){
                if(SliceValue > roomZ )
                    SliceValue = roomZ ;

                go.Size.Set( roomX , roomY , 0 );
                // Z slices sit 0.0723 past SliceValue, and the frame gets the same offset.
                go.Translation.Set(roomX/2 , roomY/2 , SliceValue + 0.0723 );
                addFrame( roomX/2 , roomY/2 , SliceValue + 0.0723  , roomX , roomY , 0 );
            }
            
            //To record this object in the GraphicsEngine.
            this.GUID = Guid.NewGuid().ToString();

            // Only a row with no GUID entry gets a map entry, a Details entry and a new object, so
            // callers remove the entry first when they want a redraw.
            if(!dictGUID.Keys.Contains(row.ToString() ?? ""))
            {   
                dictGUID.Add( row.ToString() ?? "" , GUID );
                Details[row] = (Axis , SliceValue , isVisible);

                this.CreateObject(go);
            }

            // This will manage visibility for the object.
            checkVisibility(isVisible , go , GUID);           
            
        }

        /// <summary>
        /// Adds a red frame with margin 0.05, sized like the slice, as a child of go at zero local
        /// translation.
        /// </summary>
        public void addFrame(double x , double y , double z , double X , double Y , double Z)
        {
            
            // Generating a surface plane
            FrameObject frame = new FrameObject();

            frame.Size.Set(X,Y,Z);
            frame.Translation.Set(0 , 0, 0 );
            frame.Margin = 0.05;
            frame.Color.Set(1,0,0);

            go.AddChild(frame);    
        }

        /// <summary>
        /// When hide is true, hides every recorded slice in all three data sets; when it is false,
        /// nothing happens.
        /// </summary>
        public void hideAll( bool hide , ICommContext context)
        {
            if (!hide )
                return;

            foreach (KeyValuePair<string , string> i in dictGUIDP )
            {
                GraphicsEngine.HideObject(i.Value);
            }

            foreach (KeyValuePair<string , string> i in dictGUIDT )
            {
                GraphicsEngine.HideObject(i.Value);
            }

            foreach (KeyValuePair<string , string> i in dictGUIDV )
            {
                GraphicsEngine.HideObject(i.Value);
            }
        }

        void checkVisibility(bool isVisible , BoxObject go , string guid)
        {
            if(!isVisible)
                GraphicsEngine.HideObject(guid);
        }

        /// <summary>
        /// Rebuilds one data set row by row: for each index from 0 up to the starting count minus
        /// 1, it deletes the graphic, removes the entry, restores axis, value and visibility from
        /// Details, then redraws. Keys must run from 0 without gaps, or the lookup throws.
        /// </summary>
        public void updateEngineTPV(Dictionary<string, string> dictGUID , Dictionary<int , (string Axis , double Value , bool is_visible)> Details)
        {
            int n = dictGUID.Count() ;
            for(int j = 0 ; j < n ;j++)
            {
                string fetchedGUID = dictGUID[j.ToString() ?? ""];
                Delete(fetchedGUID);
                dictGUID.Remove(j.ToString() ?? "");

                if (Details.TryGetValue(j, out var data))
                {
                    (Axis, SliceValue , isVisible) = data ;
                }

                // re-computing core logic
                MakePlotData(j, dictGUID , Details);
            }

        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (!IsGeometryActive || IsEditing)
            {
                return;
            }

            if (dictGUIDP.Count > 0)
            {
                updateEngineTPV(dictGUIDP, DetailsP);
            }
            if (dictGUIDT.Count > 0)
            {
               updateEngineTPV(dictGUIDT, DetailsT);
            }
            if (dictGUIDV.Count > 0)
            {
               updateEngineTPV(dictGUIDV, DetailsV);
            }
        }

        /// <summary>
        /// Data must hold Row and Maximum_Rows as boxed int, Data_Type and Axis as string, Value as
        /// double and is_Visible as bool; a missing key or a different boxed type throws. Only the
        /// exact strings Pressure, Temprature and Velocity select a data set; any other string just
        /// updates the shared fields.
        /// </summary>
        public void setValues( Dictionary<string , object>Data)
        {

            i = (int)Data["Row"] ;
            maxRow = (int)Data["Maximum_Rows"] ;
            Datatype =  (string)Data["Data_Type"];
            Axis =  (string)Data["Axis"];
            SliceValue = (double)Data["Value"];
            isVisible =  (bool)Data["is_Visible"];

            if(Datatype == "Pressure")
            {
                MakePlotData(i, dictGUIDP,DetailsP);
            }
            if(Datatype == "Temprature")
            {
                MakePlotData(i, dictGUIDT,DetailsT);

            }
            if(Datatype == "Velocity")
            {
                MakePlotData(i, dictGUIDV,DetailsV);
            }
        }

        /// <summary>
        /// Takes the same inputs as setValues but goes through valuesDetails, which trims, creates
        /// or redraws rows instead of only drawing them.
        /// </summary>
        public void setValuesOne( Dictionary<string , object>Data)
        {
            i = (int)Data["Row"] ;
            maxRow = (int)Data["Maximum_Rows"] ;
            Datatype =  (string)Data["Data_Type"];
            Axis =  (string)Data["Axis"];
            SliceValue = (double)Data["Value"];
            isVisible =  (bool)Data["is_Visible"];
            
            if(Datatype == "Pressure")
            {
                 valuesDetails(dictGUIDP,DetailsP);
            }
            if(Datatype == "Temprature")
            {
                valuesDetails(dictGUIDT,DetailsT);
            }
            if(Datatype == "Velocity")
            {
                valuesDetails(dictGUIDV,DetailsV);
            }
        }

    }
}
