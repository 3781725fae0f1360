/*
 * Holds the settings for post-processing contour slices of temperature, pressure and air velocity
 * as named child comms, and turns them into plot rows and text lines. AdvPostProcessingComm
 * registers each child under a string key in its constructor, and each property reads it back by
 * that key with a cast. SetContourData, GetContourData and RemoveContourData add, fetch and trim
 * AdvPostData slices chosen by a data-type string and an index. display and MakePlotData pass
 * slice values as key/value dictionaries to a SurfacePlot object, while the Return...SliceData
 * methods write the slices on one axis as numbered text lines. The data-type text must be exactly
 * "Temprature", "Pressure" or "Velocity"; any other value matches no case, and the file also
 * declares three small document classes.
 */
namespace Welvoro.CoolSim.DataComms
{
    #region "Imports"

    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Graphics.Geometry;
    using Welvoro.CoolSim.Comms;
    using System;
    using System.Collections.Generic;
    #endregion "Imports"

    #region "Declarations"
    /// <summary>
    /// A document comm used to support Advanced PostProcessing basic calculations
    /// </summary>
    public class AdvPostProcessingComm : GeometryBrickComm
    {
        protected bool m_UseAdvancePostProcessing;
        protected bool m_CloudON;
        protected bool m_AnimationON = true;
        /// <summary>
        /// surface is taken from SurfacePlot.getInstance when this comm is created; display and
        /// MakePlotData both send their row dictionaries to this one object.
        /// </summary>
        SurfacePlot surface = SurfacePlot.getInstance;
        #endregion "Declarations"

        #region "Constructors, etc."
        /// <summary>
        /// Initializes a new instance of the <see cref="AdvPostProcessingComm"/> class.
        /// </summary>
        public AdvPostProcessingComm()
        {
            // Set Icon Resource to new Report Graph
            SmallIconResource = "Report_Button_48x48.png";

            //Add Data Members of contourPlotting
            this.Add("Modify Post Processing", new BoolComm(false));
            // Each child is stored under a string key that a property below reads back by the same
            // text, so a key changed here must be changed in its getter as well; the four switches
            // all start off.
            this.Add("Cloud ON", new BoolComm(false));
            this.Add("Animation ON", new BoolComm(false));
            this.Add("Velocity Contour ON", new BoolComm(false));

            //Add container of count of number of particular contour
            this.Add("NumberOfTempContour", new IntegerComm(1));
            // These count settings start at 1 while the slice containers below start empty; the
            // Return...SliceData methods loop up to these counts and skip any index a container
            // does not yet hold.
            this.Add("NumberOfPressureContour", new IntegerComm(1));
            this.Add("NumberOfAirVelocityContour", new IntegerComm(1));

            //Add Cotainer for Contour data for different Quantity
            this.Add("Temparature Contour Data", new AdvPostDataContainer());
            // The slice containers hold the AdvPostData entries that SetContourData appends and
            // RemoveContourData trims.
            this.Add("Pressure Contour Data", new AdvPostDataContainer());
            this.Add("Air Velocity Contour Data", new AdvPostDataContainer());

            //Add Cotainer for Temprature limit
            this.Add("Temperature Auto Scale", new BoolComm(true));
            // Quantity is set before ValueFromString, so the "32 F" text is parsed by a comm that
            // already has the Temperature quantity; min and max both start at the same value.
            var minTemperature = new DoubleComm();
            minTemperature.Quantity = "Temperature";
            minTemperature.ValueFromString("32 F");
            this.Add("Min Temperature", minTemperature);
            var maxTemperature = new DoubleComm();
            maxTemperature.Quantity = "Temperature";
            maxTemperature.ValueFromString("32 F");
            this.Add("Max Temperature", maxTemperature);

            //Add Cotainer for AirVelocity Limit
            this.Add("Air Velocity Auto Scale", new BoolComm(true));
            // Velocity and pressure limits are given a plain numeric Value of 0.0 instead of a
            // unit string, and their auto scale switches start on.
            this.Add("Min Velocity", new DoubleComm() { Quantity = "Velocity", Value = 0.0 });
            this.Add("Max Velocity", new DoubleComm() { Quantity = "Velocity", Value = 0.0 });

            //Add Cotainer for pressure limit
            this.Add("Pressure Auto Scale", new BoolComm(true));
			// Reference Pressure is free text, starting as "Average Room", and is read back
			// through the ReferencePressure getter.
			this.Add("Reference Pressure",new Welvoro.Comm.Atoms.StringComm() { Value = "Average Room"});
            this.Add("Min Pressure", new DoubleComm() { Quantity = "Pressure", Value = 0.0 });
            this.Add("Max Pressure", new DoubleComm() { Quantity = "Pressure", Value = 0.0 });

            //Add For Pathlines
		    this.Add("Pathlines", new Welvoro.Comm.Atoms.StringComm() { Value = "Medium" });
        }
        #endregion "Constructors, etc."
       
        #region "Properties"

        /// <summary>
        /// Gets TemparatureContourData
        /// </summary>
        public AdvPostDataContainer TemparatureContourData
        {
            // Each getter looks up its child by key and casts it; if the child stored under that
            // key has another type, the cast throws InvalidCastException.
            get { return (AdvPostDataContainer)this["Temparature Contour Data"]; }
        }
        /// <summary>
        /// Gets PressureContourData
        /// </summary>
        public AdvPostDataContainer PressureContourData
        {
            get { return (AdvPostDataContainer)this["Pressure Contour Data"]; }
        }
        /// <summary>
        /// Gets AirVelocityContourData
        /// </summary>
        public AdvPostDataContainer AirVelocityContourData
        {
            get { return (AdvPostDataContainer)this["Air Velocity Contour Data"]; }
        }
        /// <summary>
        /// Gets CloudON
        /// </summary>
        public BoolComm CloudON
        {
            get { return (BoolComm)this["Cloud ON"]; }
        }
        /// <summary>
        /// Gets AnimationON
        /// </summary>
        public BoolComm AnimationON
        {
            get { return (BoolComm)this["Animation ON"]; }
        }
        /// <summary>
        /// Gets UseAdvancePostProcessing
        /// </summary>
        public BoolComm UseAdvancePostProcessing
        {
            // This getter reads the "Modify Post Processing" key, not a key named after the
            // property.
            get { return (BoolComm)this["Modify Post Processing"]; }
        }
        
        /// <summary>
        /// Gets VelocityContourON
        /// </summary>
        public BoolComm VelocityContourON
        {
            get { return (BoolComm)this["Velocity Contour ON"]; }
        }
        
        
        /// <summary>
        /// Gets TemperatureAutoScale
        /// </summary>
        public BoolComm TemperatureAutoScale
        {
            get { return (BoolComm)this["Temperature Auto Scale"]; }
        }
        ///  <summary>
        /// Gets MinTemperature
        /// </summary>
        public DoubleComm MinTemperature
        {
            get { return (DoubleComm)this["Min Temperature"]; }
        }
        ///  <summary>
        /// Gets MaxTemperature
        /// </summary>
        public DoubleComm MaxTemperature
        {
            get { return (DoubleComm)this["Max Temperature"]; }
        }

        /// <summary>
        /// Gets AirVelocityAutoScale
        /// </summary>
        public BoolComm AirVelocityAutoScale
        {
            get { return (BoolComm)this["Air Velocity Auto Scale"]; }
        }
        ///  <summary>
        /// Gets MinVelocity
        /// </summary>
        public DoubleComm MinVelocity
        {
            get { return (DoubleComm)this["Min Velocity"]; }
        }
        ///  <summary>
        /// Gets MaxVelocity
        /// </summary>
        public DoubleComm MaxVelocity
        {
            get { return (DoubleComm)this["Max Velocity"]; }
        }

        /// <summary>
        /// Gets PressureAutoScale
        /// </summary>
        public BoolComm PressureAutoScale
        {
            get { return (BoolComm)this["Pressure Auto Scale"]; }
        }
        ///  <summary>
        /// Gets MinPressure
        /// </summary>
        public DoubleComm MinPressure
        {
            get { return (DoubleComm)this["Min Pressure"]; }
        }
        ///  <summary>
        /// Gets MaxPressure
        /// </summary>
        public DoubleComm MaxPressure
        {
            get { return (DoubleComm)this["Max Pressure"]; }
        }
        ///<summary>
        /// Get Pathline Reference
        /// </summary>
        public StringComm Pathlines
        {
            get { return (StringComm)this["Pathlines"]; }
        }
		/// <summary>
		/// Get Ref Pressure
		/// </summary>
		public StringComm ReferencePressure
		{
			get { return (StringComm)this["Reference Pressure"]; }
		}
        ///  <summary>
        /// Gets NumberVelocity
        /// </summary>
        public IntegerComm NumberVelocity
        {
            // The three Number... counts are kept apart from the container counts; the
            // Return...SliceData methods use them as their loop bounds.
            get { return (IntegerComm)this["NumberOfAirVelocityContour"]; }
        }
        ///  <summary>
        /// Gets NumberTemperature
        /// </summary>
        public IntegerComm NumberTemperature
        {
            get { return (IntegerComm)this["NumberOfTempContour"]; }
        }
        ///  <summary>
        /// Gets NumberPressure
        /// </summary>
        public IntegerComm NumberPressure
        {
            get { return (IntegerComm)this["NumberOfPressureContour"]; }
        }
        #endregion
        #region "Methods"
        /// <summary>
        /// Get ContourData
        /// </summary>
        /// <param name="Datatype">quantity of contour temp/pressure/velocity</param>
        /// <param name="Index">index of Contour</param>
        /// <param name="context">The Context</param>
        public virtual AdvPostData GetContourData(string Datatype,int Index, ICommContext context)
        {
            // Returns the slice at Index from the container chosen by Datatype, or null when Index
            // is not below that container's Count or Datatype matches no case. With two pressure
            // slices, Index 1 returns the second slice and Index 2 returns null.
            AdvPostData CMyResult = null;
            switch (Datatype)
            {
                case "Temprature":
                    if (Index < TemparatureContourData.Count)
                    {
                        return (AdvPostData)TemparatureContourData[Index];
                    }
                    break;
                case "Pressure":
                    if (Index < PressureContourData.Count)
                    {
                        return (AdvPostData)PressureContourData[Index];
                    }
                    break;
                case "Velocity":
                    if (Index < AirVelocityContourData.Count)
                    {
                        return (AdvPostData)AirVelocityContourData[Index];
                    }
                    break;
            }
            return CMyResult;
        }
        /// <summary>
        /// Sends every stored slice to surface.setValues, temperature first, then pressure, then
        /// velocity, one dictionary per slice holding its row index, the container count, the type
        /// text, its axis and its slice value.
        /// </summary>
        public void display(ICommContext context)
        {
            // Visible is never changed, so each dictionary sent here has is_Visible false whatever
            // the slice's own Visible flag holds.
            bool Visible = false;
            for (int i = 0; i < TemparatureContourData.Count; i++)
            {
                // i stays below the container count, so GetContourData returns a slice here and
                // slice.Axis is read without a null check.
                AdvPostData slice = GetContourData("Temprature", i, context);
                Dictionary<string, object> keyValue = new Dictionary<string, object>();
                keyValue.Add("Row", i);
                keyValue.Add("Maximum_Rows", TemparatureContourData.Count);
                keyValue.Add("Data_Type", "Temprature");
                keyValue.Add("Axis", slice.Axis.Value);
                keyValue.Add("Value", slice.SliceValue.Value);
                keyValue.Add("is_Visible", Visible);
                // setValues is called once per slice, so three temperature slices go out as rows
                // 0, 1 and 2, each with Maximum_Rows 3.
                surface.setValues(keyValue);
            }
            for (int i = 0; i < PressureContourData.Count; i++)
            {
                AdvPostData slice = GetContourData("Pressure", i, context);
                Dictionary<string, object> keyValue = new Dictionary<string, object>();
                keyValue.Add("Row", i);
                keyValue.Add("Maximum_Rows", PressureContourData.Count);
                keyValue.Add("Data_Type", "Pressure");
                keyValue.Add("Axis", slice.Axis.Value);
                keyValue.Add("Value", slice.SliceValue.Value);
                keyValue.Add("is_Visible", Visible);
                surface.setValues(keyValue);
            }
            for (int i = 0; i < AirVelocityContourData.Count; i++)
            {
                AdvPostData slice = GetContourData("Velocity", i, context);
                Dictionary<string, object> keyValue = new Dictionary<string, object>();
                keyValue.Add("Row", i);
                keyValue.Add("Maximum_Rows", AirVelocityContourData.Count);
                keyValue.Add("Data_Type", "Velocity");
                keyValue.Add("Axis", slice.Axis.Value);
                keyValue.Add("Value", slice.SliceValue.Value);
                keyValue.Add("is_Visible", Visible);
                surface.setValues(keyValue);
            }
        }
        /// <summary>
        /// Builds one dictionary with the same six keys display uses, but from the caller's values
        /// instead of a stored slice, and sends it through setValuesOne rather than setValues.
        /// </summary>
        public virtual void MakePlotData(int i, int maxRow, string Datatype, string Axis, double SliceValue, bool isVisible, ICommContext context)
        {
            Dictionary<string, object> keyValue = new Dictionary<string, object>();
            keyValue.Add("Row", i);
            keyValue.Add("Maximum_Rows", maxRow);
            keyValue.Add("Data_Type", Datatype);
            keyValue.Add("Axis", Axis);
            keyValue.Add("Value", SliceValue);
            keyValue.Add("is_Visible", isVisible);
            surface.setValuesOne(keyValue);
        }
        /// <summary>
        /// Used for removing extra contour from container in UI.
        /// </summary>
        public void RemoveContourData(string Datatype, int MaxSize, ICommContext context)
        {
            // Trims the container chosen by Datatype down to its first MaxSize slices; a MaxSize
            // at or above the count, or an unknown Datatype, leaves it unchanged.
            switch (Datatype)
            {
                case "Temprature":
                    if (MaxSize < TemparatureContourData.Count)
                    {
                        // Walking down from the last index takes the top slice each step, so the
                        // lower indices still to be visited keep their place. With 5 slices and
                        // MaxSize 2, indices 4, 3 and 2 are removed and 0 and 1 stay.
                        for (int i = TemparatureContourData.Count - 1; i >= MaxSize; i--)
                        {
                            TemparatureContourData[i].RemoveFromParent();
                        }
                    }
                    break;
                case "Pressure":
                    if (MaxSize < PressureContourData.Count)
                    {
                        for (int i = PressureContourData.Count -1; i >= MaxSize; i--)
                        {
                            PressureContourData[i].RemoveFromParent();
                        }
                    }
                    break;
                case "Velocity":
                    if (MaxSize < AirVelocityContourData.Count)
                    {
                        for (int i = AirVelocityContourData.Count - 1; i >= MaxSize; i--)
                        {
                            AirVelocityContourData[i].RemoveFromParent();
                        }
                    }
                    break;
            }
        }
        /// <summary>
        /// Sets ContourData
        /// </summary>
        /// <param name="Datatype">quantity of contour temp/pressure/velocity</param>
        /// <param name="Index">index of Contour</param>
        /// <param name="Axis">axis of Contour</param>
        /// <param name="SliceValue">slice value of Contour</param>
        /// <param name="Visible">visibility of Contour</param>
        /// <param name="context">The Context</param>
        public virtual void SetContourData(string Datatype,int Index, string Axis, double SliceValue, bool Visible,ICommContext context)
        {
            AdvPostData slice = null;
            // An existing slice at Index is updated in place; otherwise a new AdvPostData is
            // appended with Add, which puts it at the end of the container rather than at Index.
            // With two temperature slices, Index 5 creates the slice at index 2.
            switch (Datatype)
            {
                case "Temprature":
                    {
                        if (Index < TemparatureContourData.Count)
                        {
                            slice = (AdvPostData)TemparatureContourData[Index];
                            slice.Axis.Value = Axis;
                            slice.SliceValue.Value = SliceValue;
                            slice.Visible.Value = Visible;


                        }
                        else
                        {
                            slice = new AdvPostData();
                            slice.Axis.Value = Axis;
                            slice.SliceValue.Value = SliceValue;
                            slice.Visible.Value = Visible;
                            // Only the new-slice branch calls Add; the update branch already works
                            // on a child of the container.
                            TemparatureContourData.Add(slice);
                        }
                    }
                    break;
                case "Pressure":
                    if (Index < PressureContourData.Count)
                    {
                        slice = (AdvPostData)PressureContourData[Index];
                        slice.Axis.Value = Axis;
                        slice.SliceValue.Value = SliceValue;
                        slice.Visible.Value = Visible;
                    }
                    else
                    {
                        slice = new AdvPostData();
                        slice.Axis.Value = Axis;
                        slice.SliceValue.Value = SliceValue;
                        slice.Visible.Value = Visible;
                        PressureContourData.Add(slice);
                    }
                    break;
                case "Velocity":
                    if (Index < AirVelocityContourData.Count)
                    {
                        slice = (AdvPostData)AirVelocityContourData[Index];
                        slice.Axis.Value = Axis;
                        slice.SliceValue.Value = SliceValue;
                        slice.Visible.Value = Visible;
                    }
                    else
                    {
                        slice = new AdvPostData();
                        slice.Axis.Value = Axis;
                        slice.SliceValue.Value = SliceValue;
                        slice.Visible.Value = Visible;
                        AirVelocityContourData.Add(slice);
                    }
                    break;
            }
        }

       
          
           
        /// <summary>
        /// return Temprature Slice data
        /// </summary>
        /// <param name="axis"> axis of Contour</param>
        /// <param name="context">The Context</param>
        public string[] ReturnTempratureSliceData(string axis, ICommContext context)
        {
            // The array has twelve slots: slot 0 takes the count line, slot 1 the line with the
            // [0]* text, and slots 2 to 11 the value lines, so ten matching slices fill it. Slots
            // left unwritten stay null.
            string[] TempratureSliceData = new string[12];

            // Count is both the number of matching slices found so far and the index printed in
            // each value line, so values are numbered 0, 1, 2 in container order among the slices
            // on the chosen axis.
            int Count = 0;
            double SliceValue = 0.0;
            // Axis is compared with ==, so only upper-case "X", "Y" or "Z" selects a branch; any
            // other text leaves Count at 0 and the method returns null.
            if (axis == "X")
            {
                TempratureSliceData[0] = "CS_temp_x_slices_count =" + Count.ToString();
                // The loop runs to the NumberTemperature setting, not to the container count; an
                // index past the container count gets null from GetContourData and is skipped.
                for (int i = 0; i < NumberTemperature.Value; i++)
                {
                    AdvPostData slice = GetContourData("Temprature", i, context);
                    if (slice != null && slice.Axis.Value == "X")
                    {
                        // The slice value is read in feet through GetValueInUnits, rounded to four
                        // decimals and printed with en-US culture, so the decimal separator is a
                        // point on any machine. A slice at 2.54321 ft becomes
                        // "CS_temp_x_value[0]=2.5432".
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        TempratureSliceData[Count + 2] = "CS_temp_x_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                // The count line and the [0]* line are rewritten after the loop, replacing the
                // placeholder written while Count was 0. For two X slices at 1.5 and 3 ft, the
                // array starts "CS_temp_x_slices_count = 2", "CS_temp_x_value = [0]*2",
                // "CS_temp_x_value[0]=1.5", "CS_temp_x_value[1]=3".
                TempratureSliceData[0] = "CS_temp_x_slices_count = " + Count.ToString();
                TempratureSliceData[1] = "CS_temp_x_value = " + "[0]*" + Count.ToString();
            }
            if (axis == "Y")
            {
                TempratureSliceData[0] = "CS_temp_y_slices_count =" + Count.ToString();
                for (int i = 0; i < NumberTemperature.Value; i++)
                {
                    AdvPostData slice = GetContourData("Temprature", i, context);
                    if (slice != null && slice.Axis.Value == "Y")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        TempratureSliceData[Count + 2] = "CS_temp_y_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                TempratureSliceData[0] = "CS_temp_y_slices_count = " + Count.ToString();
                // The Y and Z [0]* lines read "CS_temp_y_value= " with no space before the equals
                // sign, while the X line of this method has one.
                TempratureSliceData[1] = "CS_temp_y_value= " + "[0]*" + Count.ToString();
            }
            if (axis == "Z")
            {
                TempratureSliceData[0] = "CS_temp_z_slices_count =" + Count.ToString();
                for (int i = 0; i < NumberTemperature.Value; i++)
                {
                    AdvPostData slice = GetContourData("Temprature", i, context);
                    if (slice != null && slice.Axis.Value == "Z")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        TempratureSliceData[Count + 2] = "CS_temp_z_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                TempratureSliceData[0] = "CS_temp_z_slices_count = " + Count.ToString();
                TempratureSliceData[1] = "CS_temp_z_value= " + "[0]*" + Count.ToString();
            }
            // A null return means no temperature slice on the chosen axis was found, so callers
            // must check for null before reading the array.
            if (Count > 0)
            {
                return TempratureSliceData;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// return Pressure Slice data
        /// </summary>
        /// <param name="axis"> axis of Contour</param>
        /// <param name="context">The Context</param>
        public string[] ReturnPressureSliceData(string axis, ICommContext context)
        {
            // Same twelve-slot layout as the temperature method, with "CS_pres_" prefixes and
            // NumberPressure bounding each loop; slice values are still read in feet.
            string[] PressureSliceData = new string[12];

            int Count = 0;
            double SliceValue = 0.0;
            if (axis == "X")
            {
                PressureSliceData[0] = "CS_pres_x_slices_count = " + Count.ToString();
                // Bounded by NumberPressure; indices past the pressure container count are
                // skipped.
                for (int i = 0; i < NumberPressure.Value; i++)
                {
                    AdvPostData slice = GetContourData("Pressure", i, context);
                    if (slice != null && slice.Axis.Value == "X")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        PressureSliceData[Count + 2] = "CS_pres_x_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                PressureSliceData[0] = "CS_pres_x_slices_count = " + Count.ToString();
                PressureSliceData[1] = "CS_pres_x_value= " + "[0]*" + Count.ToString();
            }
            if (axis == "Y")
            {
                PressureSliceData[0] = "CS_pres_y_slices_count =" + Count.ToString();
                for (int i = 0; i < NumberPressure.Value; i++)
                {
                    AdvPostData slice = GetContourData("Pressure", i, context);
                    if (slice != null && slice.Axis.Value == "Y")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        PressureSliceData[Count + 2] = "CS_pres_y_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                PressureSliceData[0] = "CS_pres_y_slices_count = " + Count.ToString();
                PressureSliceData[1] = "CS_pres_y_value= " + "[0]*" + Count.ToString();
            }
            if (axis == "Z")
            {
                PressureSliceData[0] = "CS_pres_z_slices_count =" + Count.ToString();
                for (int i = 0; i < NumberPressure.Value; i++)
                {
                    AdvPostData slice = GetContourData("Pressure", i, context);
                    if (slice != null && slice.Axis.Value == "Z")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        PressureSliceData[Count + 2] = "CS_pres_z_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                PressureSliceData[0] = "CS_pres_z_slices_count = " + Count.ToString();
                PressureSliceData[1] = "CS_pres_z_value= " + "[0]*" + Count.ToString();
            }
            // Null again means no pressure slice lies on the chosen axis or the axis text matched
            // no branch.
            if (Count > 0)
            {
                return PressureSliceData;
            }
            else
            {
                return null;
            }
        }
        /// <summary>
        /// return AirVelocity Slice data
        /// </summary>
        /// <param name="axis"> axis of Contour</param>
        /// <param name="context">The Context</param>
        public string[] ReturnAirVelocitySliceData(string axis, ICommContext context)
        {
            // Same layout once more, with "CS_velocity_" prefixes and NumberVelocity bounding each
            // loop; ten matching slices fill the array.
            string[] VelocitySliceData = new string[12];

            int Count = 0;
            double SliceValue = 0.0;
            if (axis == "X")
            {
                VelocitySliceData[0] = "CS_velocity_x_slices_count = " + Count.ToString();
                // Bounded by NumberVelocity; indices past the velocity container count are
                // skipped.
                for (int i = 0; i < NumberVelocity.Value; i++)
                {
                    AdvPostData slice = GetContourData("Velocity", i, context);
                    if (slice != null && slice.Axis.Value == "X")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        VelocitySliceData[Count + 2] = "CS_velocity_x_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                VelocitySliceData[0] = "CS_velocity_x_slices_count = " + Count.ToString();
                VelocitySliceData[1] = "CS_velocity_x_value= " + "[0]*" + Count.ToString();
            }
            if (axis == "Y")
            {
                VelocitySliceData[0] = "CS_velocity_y_slices_count =" + Count.ToString();
                for (int i = 0; i < NumberVelocity.Value; i++)
                {
                    AdvPostData slice = GetContourData("Velocity", i, context);
                    if (slice != null && slice.Axis.Value == "Y")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        VelocitySliceData[Count + 2] = "CS_velocity_y_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                VelocitySliceData[0] = "CS_velocity_y_slices_count = " + Count.ToString();
                VelocitySliceData[1] = "CS_velocity_y_value= " + "[0]*" + Count.ToString();
            }
            if (axis == "Z")
            {
                VelocitySliceData[0] = "CS_velocity_z_slices_count =" + Count.ToString();
                for (int i = 0; i < NumberVelocity.Value; i++)
                {
                    AdvPostData slice = GetContourData("Velocity", i, context);
                    if (slice != null && slice.Axis.Value == "Z")
                    {
                        SliceValue = Math.Round(slice.SliceValue.GetValueInUnits("ft"), 4);
                        VelocitySliceData[Count + 2] = "CS_velocity_z_value[" + Count.ToString() + "]=" + SliceValue.ToString(System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                        Count++;
                    }
                }
                VelocitySliceData[0] = "CS_velocity_z_slices_count = " + Count.ToString();
                VelocitySliceData[1] = "CS_velocity_z_value= " + "[0]*" + Count.ToString();
            }
            // Null means no velocity slice lies on the chosen axis or the axis text matched no
            // branch.
            if (Count > 0)
            {
                return VelocitySliceData;
            }
            else
            {
                return null;
            }
        }
        #endregion "Methods"
    }


    /// <summary>
    /// A document container whose constructor only sets four flags of the base container and adds
    /// no children of its own.
    /// </summary>
    public class CFARunContainer : Welvoro.Comm.Containers.ContainerOfDocuments
    {
        #region "Constructor"

        public CFARunContainer()
        {
            // Child creation is switched on automatically, ContainerNotStoredInDB is false, names
            // are ignored during a merge and children without a match are removed during a merge.
            CanCreateChildAutomatically = true;
            ContainerNotStoredInDB = false;
            IgnoreNamesDuringMerge = true;
            RemoveUnmatchedDuringMerge = true;
        }

        #endregion "Constructor"
    }


    /// <summary>
    /// A derived DocumentPropertyProxy that provides (proxies) access to the main table properties
    /// for a Comm derived from Document. This document preoperty proxy is specific to CoolSim
    /// and will expose properties including the "CalculateResults" command.
    /// </summary>
    public class CoolSimDocPropertyProxy : Welvoro.Comm.Extensions.DocumentPropertyProxy
    {
        #region "Constructor, etc."

        /// <summary>
        /// Initializes a new instance of the <see cref="CoolSimDocPropertyProxy" /> class.
        /// </summary>
        public CoolSimDocPropertyProxy()
        {
            // Set Icon Resource to new Report Graph
            SmallIconResource = "Report_Button_48x48.png";

            // ProxiedPropertyNames is set to the single name ModelDescription.
            ProxiedPropertyNames = "ModelDescription";
        }

        #endregion // Constructor, etc.

        #region "Methods"

        /// <summary>
        /// Run Calculation and Display Results in Output View.
        /// </summary>
        /// <param name="context">The Context</param>
        public void CalculateResults(ICommContext context)
        {
                // Do nothing, this is done via extension.
        }

        #endregion // Methods
    }


    /// <summary>
    /// Container where Recirculation Index models are stored
    /// </summary>
    public class CPVDataContainer : Welvoro.Comm.Containers.ContainerOfDocuments
    {
        /// <summary>
        /// CracOn, FlowRate and SupplyTemperature read back the children added in the constructor
        /// by their keys and cast them, so each key must match the text used in Add.
        /// </summary>
        public BoolComm CracOn { get { return (BoolComm)this["CRAC On"]; } }

        public DoubleComm FlowRate { get { return (DoubleComm)this["Flow Rate"]; } }

        public DoubleComm SupplyTemperature { get { return (DoubleComm)this["Supply Temperature"]; } }

        public CPVDataContainer()
            : base()
        {
            // CRAC On starts true; Flow Rate and Supply Temperature receive only a quantity,
            // VolumeFlowRate and Temperature, and keep the value a new DoubleComm starts with.
            this.Add("CRAC On", new BoolComm(true));
            this.Add("Flow Rate", new DoubleComm() { Quantity = "VolumeFlowRate" });
            this.Add("Supply Temperature", new DoubleComm() { Quantity = "Temperature" });
        }

    }
}
