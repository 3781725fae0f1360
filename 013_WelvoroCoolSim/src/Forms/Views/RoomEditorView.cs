/*
 * Runs the Room Editor dialog between the model and the user. "UpdateAndShowDialog" loads every
 * value into the view's m_ fields and then into the controls. From then on, each TextChanged or
 * CheckedChanged handler copies the user's edit back into its m_ field, and the radio handlers
 * keep the floor, return-air and plenum choices consistent with one another. A unit change sends a
 * Reload command carrying the unit and the current value, and the model's matching Update reply
 * writes the converted text back into the box. Apply or OK first checks every enabled number
 * field, then sends the whole state as "UpdateData" with a flag saying whether the footprint or
 * external flow changed since the last Apply.
 */
using System;
using System.Collections.Generic;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using System.Reflection;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Views
{
    /// The Room Editor: where the room's layout, geometry and air are described, and its walls
    /// and adjacent rooms.
    public partial class RoomEditorView : ViewBase
    {
        #region Members

		/// <summary>
		/// Maps a zero-based start index to a letter and back: index 0 is "A", 25 is "Z". Both
		/// setLabelling and letterIndex use it.
		/// </summary>
		const string c_base26Chars = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";

		//--------------- Double Size Variables --------------------
		// These view-side fields hold what the model sent with "UpdateAndShowDialog",
		// and what the form's text boxes have changed since:
		double m_tileSize;
		double m_supplyPlenumHeight;
		double m_ceilingPlenumHeight;
		double m_dimX;
		/// <summary>
		/// Holds the room height. It is fed by roomHeightTextBox and sent as "RoomDimensionY".
		/// </summary>
		double m_dimY;
		double m_dimZ;
		double m_totalHeight;
		double m_tileOffsetX;
		double m_tileOffsetZ;
		double m_density;
		double m_altitude;

		/// <summary>
		/// Zero-based start positions for the tile labels on each axis. Letter "A" and number 1
		/// both mean 0.
		/// </summary>
		int m_xAxisStartIndex;
		int m_zAxisStartIndex;

		/// <summary>
		/// Like the other numeric fields, these two keep the last text that converted. A box left
		/// unreadable leaves the older value here.
		/// </summary>
		double m_roomAdjacentTemperature;
		double m_wallThermalResistance;

		double m_externalFlowDimX;
		double m_externalFlowDimY;
		double m_externalFlowDimZ;

		double m_returnPlenumDefault;
		double m_supplyPlenumDefault;

		//-------------- Bool Variables ---------------------
		bool m_isRaisedFloor;
		/// <summary>
		/// Also mirrors isExternalFLow. When it is set, the floor and return choices are forced and
		/// locked.
		/// </summary>
		bool m_isExternalFlow;
		bool m_useAltitude;

		/// <summary>
		/// Mirrors AllWallsCheckBox, which also enables or disables the wall resistance and
		/// adjacent temperature fields.
		/// </summary>
		bool m_allWalls;
		//------------- String Variables ----------------

		// Preferred SI units:

		// We need preferred length unit String:
		string m_lengthPrefferedUnit;
		// We need preferred temperature unit String:
		string m_temperaturePrefferedUnit;


		/// <summary>
		/// Each holds the Text of its unit combo box and is sent with its value on Apply. All
		/// length units start out as the preferred length unit.
		/// </summary>
		string m_dimXUnit;
		string m_dimZUnit;
		string m_supplyPlenumHeightUnit;
		string m_roomHeightUnit;
		string m_ceilingPlenumHeightUnit;
		string m_totalHeightUnit;
		string m_tileOffsetXUnit;
		string m_tileOffsetZUnit;
		string m_altitudeFromSeaLevelunit;
		string m_densityUnit;
		string m_temperatureUnit;
		string m_WallResistanceUnit;


		/// <summary>
		/// One of "Alphabet", "AlphabetReverse", "Integer" or "IntegerReverse". getRoomLabelling
		/// rebuilds it from the radio buttons just before Apply.
		/// </summary>
		string m_xAxisLabelType;
		string m_zAxisLabelType;

		/// <summary>
		/// Set only through showTilesCheckBox and sent as "ShowTiles".
		/// </summary>
		bool m_showTiles;

		/// <summary>
		/// Kept equal to the name box's text by roomNameTextBox_TextChanged.
		/// </summary>
		string m_roomName;
		//------------- Geometry change detection ---------------------

		private class GeometryState
		{
			/// <summary>
			/// HasAnyFieldChanged compares these public fields by reflection. Any public field
			/// added here joins the geometry-change test without further code.
			/// </summary>
			public double DimX;
			public double DimZ;
			public bool IsExternalFlow;
		}

		/// <summary>
		/// Both snapshots are built in updateAndShowDialog. apply replaces previousGeometry with
		/// each new snapshot, so a comparison always looks back to the previous Apply or to the
		/// dialog's opening.
		/// </summary>
		private GeometryState currentGeometry;
		private GeometryState previousGeometry;

		//------------- Methods ---------------------
		/// True when there is no previous state, or any public instance field differs between
		/// the two.
		public static bool HasAnyFieldChanged<T>(T current, T previous) where T : class
		{
			// With no earlier snapshot everything counts as changed. This way the first comparison
			// can never report "unchanged" by accident.
			if (previous == null) return true;

			// Only public instance fields are read, so private fields or properties added to T are
			// not compared.
			FieldInfo[] fields = typeof(T).GetFields(
				BindingFlags.Instance | BindingFlags.Public
			);

			foreach (FieldInfo field in fields)
			{
				// Each value comes back boxed. Object.Equals then compares the boxed doubles or
				// bools by value, not by reference. For example, DimX 10 against 10 matches, while
				// 10 against 12 returns true at once.
				object currentValue = field.GetValue(current);
				object previousValue = field.GetValue(previous);

				if (!Equals(currentValue, previousValue))
					return true;
			}

			return false;
		}

		#endregion

		#region ViewBase Overrides

		/// <summary>
		/// InitializeComponent builds every control. The m_ fields keep their defaults until the
		/// model sends "UpdateAndShowDialog".
		/// </summary>
		public RoomEditorView(ICommContext context) : base(context)
        {
            InitializeComponent();
        }

        protected override bool OpensBeside
        {
            get { return true; }
        }

        public override void HandleCommandEvent(IModel sender,
            CommandEventArgs args)
        {
            // Dispatches the model's commands by name. A name not listed here is ignored without
            // error.
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
                    
                // Sent by the model with a new total height, and with new room dimensions when
                // external flow is on.
                case "UpdateRoomData":
                    updateRoomData(args.Data);
                    break;

                // The Update* cases below are the replies to the Reload* commands that the unit
                // combo boxes send. Each writes a converted value into its text box.
                case "UpdateDimXValue":
                    updateDimXValue(args.Data);
                    break;

                case "UpdateDimZValue":
                    updateDimZValue(args.Data);
                    break;

                case "UpdateRoomHeightValue":
                    updateRoomHeightValue(args.Data);
                    break;

                case "UpdateCeilingHeight":
                    updateCeilingHeight(args.Data);
                    break;

                case "UpdateTotalHeight":
                    updateTotalHeight(args.Data);
                    break;

                case "UpdateTileOffsetX":
                    updateTileOffsetX(args.Data);
                    break;

                case "UpdateTileOffsetZ":
                    updateTileOffsetZ(args.Data);
                    break;

                case "UpdateAltitudeFromSeaLevel":
                    updateAltitudeFromSeaLevel(args.Data);
                    break;

                case "UpdateDensity":
                    updateDensity(args.Data);
                    break;

                case "UpdateThermalResistance":
                    updateThermalResistance(args.Data);
                    break;

                case "UpdateAdjacentRoomTemperature":
                    updateAdjacentRoomTemperature(args.Data);
                    break;

                case "UpdateSupplyPlenumHeightValue":
                    updateSupplyPlenumHeightValue(args.Data);
                    break;
            }

        }


        /// <summary>
        /// Each value is unboxed straight to its type, so the model must box exactly a double, bool
        /// or int as cast here. A missing key throws KeyNotFoundException, and a mismatched box,
        /// such as an int where a double is expected, throws InvalidCastException.
        /// </summary>
        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            m_tileSize = (double)data["TileSize"];
            m_isRaisedFloor = (bool)data["RaisedFloor"];
            m_supplyPlenumHeight = (double)data["SupplyPlenumHeight"];
            m_ceilingPlenumHeight = (double)data["ReturnPlenumHeight"];
            m_isExternalFlow = (bool)data["IsExternalFlow"];
            m_dimX = (double)data["SizeX"];
            m_dimY = (double)data["SizeY"];
            m_dimZ = (double)data["SizeZ"];
            m_totalHeight = (double)data["TotalHeight"];
            m_tileOffsetX = (double)data["TileOffsetX"];
            m_tileOffsetZ = (double)data["TileOffsetZ"];
            m_useAltitude = (bool)data["UseAltitude"];
            m_density = (double)data["Density"];
            m_altitude = (double)data["Altitude"];
            m_xAxisLabelType = data["XAxisLabelType"].ToString();
            m_xAxisStartIndex = (int)data["XAxisStartIndex"];
            m_zAxisLabelType = data["ZAxisLabelType"].ToString();
            m_zAxisStartIndex = (int)data["ZAxisStartIndex"];
            m_showTiles = (bool)data["ShowTiles"];
            m_roomAdjacentTemperature = (double)data["RoomAdjacentTemperature"];
            m_wallThermalResistance = (double)data["WallThermalResistance"];
            m_externalFlowDimX = (double)data["ExternalFlowDimX"];
            m_externalFlowDimY = (double)data["ExternalFlowDimY"];
            m_externalFlowDimZ = (double)data["ExternalFlowDimZ"];
            m_returnPlenumDefault = (double)data["ReturnPlenumDefault"]; 
            m_supplyPlenumDefault = (double)data["SupplyPlenumDefault"]; 
            // The key names are looked up exactly as written here and must match the names the
            // model uses.
            m_lengthPrefferedUnit = data["LengthPreferedUnit"].ToString();
            m_temperaturePrefferedUnit = data["TemperaturePrefferedUnit"].ToString();

            m_roomName = data["RoomName"].ToString();
            m_allWalls = (bool)data["AllWalls"];



            //----------- Assigning preferred SI units to all the units in the form -----------------

            // Length
            m_dimXUnit = this.m_lengthPrefferedUnit;
            // The units start from the preferred unit. If that unit is not in the combo lists, the
            // combo handlers can later overwrite these fields with whatever the combos show.
            m_dimZUnit = this.m_lengthPrefferedUnit;
            m_roomHeightUnit = this.m_lengthPrefferedUnit;
            m_supplyPlenumHeightUnit = this.m_lengthPrefferedUnit;
            m_ceilingPlenumHeightUnit = this.m_lengthPrefferedUnit;
            m_totalHeightUnit = this.m_lengthPrefferedUnit;
            m_tileOffsetXUnit = this.m_lengthPrefferedUnit;
            m_tileOffsetZUnit = this.m_lengthPrefferedUnit;
            m_altitudeFromSeaLevelunit = this.m_lengthPrefferedUnit;

            // Density
            m_densityUnit = "kg/m3";

            //Temperature
            m_temperatureUnit = m_temperaturePrefferedUnit;

            //Wall Thermal Resistance
            m_WallResistanceUnit = "m2-K/W";
            //----------------------------------------------------------------------------------------------------

            setLengthUnit(m_lengthPrefferedUnit);
            // These four calls and setLengthUnit just above select unit indexes. Each index that
            // actually changes raises SelectedIndexChanged, which rewrites the matching m_*Unit
            // from the combo text and sends a Reload command carrying the values just loaded.
            setTempUnit(m_temperaturePrefferedUnit);
            setDensityUnit();
            setWallThermalResistanceUnit();
            // Picks the return-air choice from the floor type and the ceiling plenum height. Its
            // CheckedChanged handlers already write plenum text and floor radios at this point.
            setRoomLayout(this.m_isRaisedFloor,
                          this.m_supplyPlenumHeight,
                          this.m_ceilingPlenumHeight);
            roomNameTextBox.Text = this.m_roomName;


            // Setting the floor radios fires the floor handlers, which can move the return choice
            // between its raised and non-raised pair. That is why setRoomLayout runs again just
            // below.
            raisedFloorRadioButton.Checked = this.m_isRaisedFloor;
            nonRaisedFloorRadioButton.Checked = !this.m_isRaisedFloor;
            setRoomLayout(this.m_isRaisedFloor, this.m_supplyPlenumHeight, this.m_ceilingPlenumHeight);
            // Applied after the layout, so a model with external flow ends up on "Directly into
            // the room" and "Directly through the room", with the layout panel locked.
            isExternalFLow.Checked = this.m_isExternalFlow;
            externalFlowButton.Enabled = this.m_isExternalFlow;
            // These assignments come after the radio handlers have written their own plenum texts,
            // so the model's numbers win. Each one also fires TextChanged, which parses the text
            // back into its m_ field.
            dimXtextBox.Text = this.m_dimX.ToString();
            dimZtextBox.Text = this.m_dimZ.ToString();
            supplyPlenumHeightTextBox.Text = this.m_supplyPlenumHeight.ToString();
            roomHeightTextBox.Text = this.m_dimY.ToString();
            ceilingPlenumHeightTextBox.Text = this.m_ceilingPlenumHeight.ToString();
            totalHeightTextBox.Text = this.m_totalHeight.ToString();
            tileOffsetXTextBox.Text = this.m_tileOffsetX.ToString();
            tileOffsetZtextBox.Text = this.m_tileOffsetZ.ToString();
            altitudeRadioButton.Checked = this.m_useAltitude;
            densityRadioButton.Checked = !this.m_useAltitude;

            // Only the field chosen by the model is filled. The other keeps whatever text it held
            // before.
            if (m_useAltitude)
            {
                altitudeTextBox.Text = this.m_altitude.ToString();
            }
            if (!m_useAltitude)
            {
                densityTextBox.Text = this.m_density.ToString();
            }
            // Set tile size
            if (m_tileSize == 0.6096)
            {
                twobytwo.Checked = true; // 2' x 2'
            }
            else
            {
                // Any size other than exactly 0.6096 lands here. The check handlers then set
                // m_tileSize to 0.6, so that is the size Apply sends whatever the model gave.
                sixtybysixty.Checked = true; // 60cm x 60cm
            }
            
            // Sets the letter-or-number radios, the start fields and the direction radios for both
            // axes, then restores the start indexes.
            setRoomLabelling(this.m_xAxisLabelType,
                             this.m_xAxisStartIndex,
                             this.m_zAxisLabelType,
                             this.m_zAxisStartIndex);
            showTilesCheckBox.Checked = this.m_showTiles;
            adjacentRoomTemperaturetextBox.Text = this.m_roomAdjacentTemperature.ToString();
            wallResisTanceTextBox.Text = this.m_wallThermalResistance.ToString();
            // Fires AllWallsCheckBox_CheckedChanged when the state changes, which enables or
            // disables the adjacent-room fields to match.
            AllWallsCheckBox.Checked = this.m_allWalls;

            // The ceiling leakage button is shown and usable only in beta mode.
            bool betaMode = Context.CurrentMainApplication.IsRunningInBetaMode(Context);
            ceilingLeakageButton.Visible = betaMode;

            // Initialize geometry state with initial values

            currentGeometry = new GeometryState
            {
                DimX = this.m_dimX,
                DimZ = this.m_dimZ,
                IsExternalFlow = this.m_isExternalFlow
            };
             
            // Both snapshots start equal to the loaded values. The first Apply therefore reports a
            // geometry change only if DimX, DimZ or external flow differ from what was loaded.
            previousGeometry = new GeometryState
            {
                DimX = this.m_dimX,
                DimZ = this.m_dimZ,
                IsExternalFlow = this.m_isExternalFlow
            };
            ceilingLeakageButton.Enabled = betaMode;

            // A Room Editor that is already open is brought to the front instead of shown again.
            bool roomEditorOpen = false;
            // Matches any open form titled "Room Editor", this one included once it has been
            // shown. A match is brought forward and no second Show happens.
            foreach (Form open in Application.OpenForms) {
                if (open.Text == "Room Editor") {
                    roomEditorOpen = true;
                    open.BringToFront();
                    break;
                }
            }
            if (!roomEditorOpen) {
                base.Show();
            }
		}

        //---- Sets the unit of the length choices to alldim ------------
        private void setLengthUnit(string unit)
        {
            // The indexes follow the lengthUnits order given to every length combo: m, cm, mm, ft,
            // in, U. Any other unit string selects nothing and leaves every combo as it was.
            switch (unit)
            {
                case "m":
                    {
						// Index 0 in *UnitComboBox below is "m", per the Items.AddRange at designer time:
						dimensionXUnitComboBox.SelectedIndex = 0;
                        dimensionZUnitComboBox.SelectedIndex = 0;
                        supplyPlenumHeightUnitComboBox.SelectedIndex = 0;
                        roomHeightUnitComboBox.SelectedIndex = 0;
                        ceilingPlenumHeightUnitComboBox.SelectedIndex = 0;
                        totalHeightUnitComboBox.SelectedIndex = 0;
                        tileOffsetXUnitComboBox.SelectedIndex = 0;
                        tileOffsetZUnitComboBox.SelectedIndex = 0;
                        altitudeComboBox.SelectedIndex = 0;
                        break;
                    }

                case "cm":
                    {
                        dimensionXUnitComboBox.SelectedIndex = 1;
                        dimensionZUnitComboBox.SelectedIndex = 1;
                        supplyPlenumHeightUnitComboBox.SelectedIndex = 1;
                        roomHeightUnitComboBox.SelectedIndex = 1;
                        ceilingPlenumHeightUnitComboBox.SelectedIndex = 1;
                        totalHeightUnitComboBox.SelectedIndex = 1;
                        tileOffsetXUnitComboBox.SelectedIndex = 1;
                        tileOffsetZUnitComboBox.SelectedIndex = 1;
                        altitudeComboBox.SelectedIndex = 1;
                        break;
                    }

                case "mm":
                    {

                        dimensionXUnitComboBox.SelectedIndex = 2;
                        dimensionZUnitComboBox.SelectedIndex = 2;
                        supplyPlenumHeightUnitComboBox.SelectedIndex = 2;
                        roomHeightUnitComboBox.SelectedIndex = 2;
                        ceilingPlenumHeightUnitComboBox.SelectedIndex = 2;
                        totalHeightUnitComboBox.SelectedIndex = 2;
                        tileOffsetXUnitComboBox.SelectedIndex = 2;
                        tileOffsetZUnitComboBox.SelectedIndex = 2;
                        altitudeComboBox.SelectedIndex = 2;
                        break;
                    }

                case "ft":
                    {

                        dimensionXUnitComboBox.SelectedIndex = 3;
                        dimensionZUnitComboBox.SelectedIndex = 3;
                        supplyPlenumHeightUnitComboBox.SelectedIndex = 3;
                        roomHeightUnitComboBox.SelectedIndex = 3;
                        ceilingPlenumHeightUnitComboBox.SelectedIndex = 3;
                        totalHeightUnitComboBox.SelectedIndex = 3;
                        tileOffsetXUnitComboBox.SelectedIndex = 3;
                        tileOffsetZUnitComboBox.SelectedIndex = 3;
                        altitudeComboBox.SelectedIndex = 3;
                        break;
                    }

                case "in":
                    {

                        dimensionXUnitComboBox.SelectedIndex = 4;
                        dimensionZUnitComboBox.SelectedIndex = 4;
                        supplyPlenumHeightUnitComboBox.SelectedIndex = 4;
                        roomHeightUnitComboBox.SelectedIndex = 4;
                        ceilingPlenumHeightUnitComboBox.SelectedIndex = 4;
                        totalHeightUnitComboBox.SelectedIndex = 4;
                        tileOffsetXUnitComboBox.SelectedIndex = 4;
                        tileOffsetZUnitComboBox.SelectedIndex = 4;
                        altitudeComboBox.SelectedIndex = 4;
                        break;
                    }

                case "U":
                    {

                        dimensionXUnitComboBox.SelectedIndex = 5;
                        dimensionZUnitComboBox.SelectedIndex = 5;
                        supplyPlenumHeightUnitComboBox.SelectedIndex = 5;
                        roomHeightUnitComboBox.SelectedIndex = 5;
                        ceilingPlenumHeightUnitComboBox.SelectedIndex = 5;
                        totalHeightUnitComboBox.SelectedIndex = 5;
                        tileOffsetXUnitComboBox.SelectedIndex = 5;
                        tileOffsetZUnitComboBox.SelectedIndex = 5;
                        altitudeComboBox.SelectedIndex = 5;
                        break;
                    }
            }
        }

        //----Sets the unit of the temperature choices to alldim---------

        private void setTempUnit(string airTempUnit)
        {
            // The indexes follow the combo's K, R, F, C order. An unknown unit falls back to K at
            // index 0.
            switch (airTempUnit)
            {
                case "K":
                    {
                        adjacentRoomTempUnitComboBox.SelectedIndex = 0;
                        break;
                    }
                case "R":
                    {
                        adjacentRoomTempUnitComboBox.SelectedIndex = 1;
                        break;
                    }

                case "F":
                    {
                        adjacentRoomTempUnitComboBox.SelectedIndex = 2;
                        break;
                    }

                case "C":
                    {
                        adjacentRoomTempUnitComboBox.SelectedIndex = 3;
                        break;
                    }
                default:
                    {
                        adjacentRoomTempUnitComboBox.SelectedIndex = 0;
                        break;
                    }
            }
        }

        //setting density unit
        private void setDensityUnit()
        {
            // Index 0 is "kg/m3", the same unit updateAndShowDialog puts in m_densityUnit.
            densityComboBox.SelectedIndex = 0;
        }

        //setting wall thermal resistance 
        private void setWallThermalResistanceUnit()
        {
            // Index 0 is "m2-K/W", matching the initial m_WallResistanceUnit.
            wallResistanceUnitComboBox.SelectedIndex = 0;
        }

        //-- Sets the supply and return choices from the floor and the ceiling plenum height ----      
        private void setRoomLayout(bool isRaisedFloor,
            double supplyPlenumHeight,
            double ceilingPlenumHeight)
        {
			// A ceiling plenum above zero selects the ceiling-plenum return for the given floor
			// type, and zero selects the direct return. For example, a raised floor with a 0.5
			// plenum checks raisedFloorCeilingPlenum, and a non-raised floor with 0 checks
			// roomSupply.
			if (isRaisedFloor)
            {
                if (ceilingPlenumHeight > 0)
                {
                    raisedFloorCeilingPlenum.Checked = true;
                }
                else
                {
                    roomReturn.Checked = true;
                }
            }
            else
            {
                if (ceilingPlenumHeight > 0)
                {
                    nonRaisedFloorCeilingPlenum.Checked = true;
                }
                else
                {
                    roomSupply.Checked = true;
                }
            }
        }
        //------- Sets how tiles are read and the first value along each axis (for initializing form)-------
        private void setRoomLabelling(string xAxisLabelType,
            int xAxisStartIndex,
            string zAxisLabelType,
            int zAxisStartIndex)
        {
            // Setting the start fields fires their change handlers, which rewrite the start
            // indexes from the control values. Clamping can alter those values.
            setLabelling(xAxisLabelType, xAxisStartIndex,
                         alphaXRadioButton, numericXRadioButton,
                         xAlphaTextBox, numericUpDownX,
                         xaxisLabelIncreasing, xaxisLabelDecreasing);

            setLabelling(zAxisLabelType, zAxisStartIndex,
                         alphaZRadioButton, numericZRadioButton,
                         zAlphaTextBox, numericUpDownZ,
                         zaxisLabelIncreasing, zaxisLabelDecreasing);

            // Restores the model's indexes after those handlers ran. For example, a start of 1200
            // clamps the number box to 999, and its handler sets 998, which is then put back to
            // 1200 here.
            m_xAxisStartIndex = xAxisStartIndex;
            m_zAxisStartIndex = zAxisStartIndex;
        }

        private static void setLabelling(string type, int start,
            RadioButton letters, RadioButton numbers,
            TextBox letter, NumericUpDown number,
            RadioButton increasing, RadioButton decreasing)
        {
			// An unrecognised type leaves every control for that axis untouched.
			if (type != "Alphabet" && type != "AlphabetReverse"
                && type != "Integer" && type != "IntegerReverse")
            {
                return;
            }

            bool isLetters = type == "Alphabet" || type == "AlphabetReverse";

            if (isLetters) { letters.Checked = true; } else { numbers.Checked = true; }

            // The letter field is set only for indexes 0 to 25. For example, 2 gives "C", and 30
            // leaves the letter as it was.
            if (start >= 0 && start < c_base26Chars.Length)
            {
                letter.Text = c_base26Chars[start].ToString();
            }

			// Kept within the range the number box allows.
			number.Value = Math.Max(number.Minimum, Math.Min(number.Maximum, start + 1));

            // The plain types mean increasing and the "Reverse" types mean decreasing.
            if (type == "Alphabet" || type == "Integer")
            {
                increasing.Checked = true;
            }
            else
            {
                decreasing.Checked = true;
            }
        }

        /// The index of the letter a field starts with, in either case; minus one where it
        /// names none.
        private static int letterIndex(string text)
        {
            // Reads only the first character, upper-cased. For example, "c" gives 2, "Bx" gives 1,
            // and "" or "7" gives -1, because IndexOf finds no match.
            return string.IsNullOrEmpty(text) ? -1 : c_base26Chars.IndexOf(char.ToUpper(text[0]));
        }

        /// <summary>
        /// Parses the adjacent room temperature. Text that will not convert leaves the previous
        /// value in place.
        /// </summary>
        private void textBox2_TextChanged(object sender, EventArgs e)
        {
            try { m_roomAdjacentTemperature = Convert.ToDouble(adjacentRoomTemperaturetextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        /// <summary>
        /// Sets the Z start index from the Z letter field. Text that is not a letter keeps the
        /// previous index.
        /// </summary>
        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            int index = letterIndex(zAlphaTextBox.Text);
            if (index >= 0) { m_zAxisStartIndex = index; }
        }

        /// <summary>
        /// Both Z radios route here or to the twin handler below. Either way the result follows
        /// alphaZRadioButton alone, so it is the same whichever radio fired.
        /// </summary>
        private void numericZRadioButton_CheckedChanged(object sender, EventArgs e)
        {
			// The field that cannot be used greys out.
			if (alphaZRadioButton.Checked)
            {
                numericUpDownZ.Enabled = false;
                zAlphaTextBox.Enabled = true;
            }
            else
            {
                zAlphaTextBox.Enabled = false;
                numericUpDownZ.Enabled = true;
            }
        }

        /// Sets up the outside of the building and the wind that blows over it.
        private void externalFlowButton_Click(object sender, EventArgs e)
        {
            // Sends an empty request and leaves the external flow settings to whoever handles
            // "LoadExternalFlow".
            var cmdData = new Dictionary<string, object>();
            CommandEventArgs e_cmdevent = CreateCommandEventArgs("LoadExternalFlow", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void isExternalFLow_CheckedChanged(object sender, EventArgs e)
        {
            // External flow forces supply directly into the room and return through the room, then
            // disables the whole layout panel so neither can be changed.
            if (isExternalFLow.Checked)
            {
				nonRaisedFloorRadioButton.Checked = true;
                roomSupply.Checked = true;
                roomFloorPanel.Enabled = false;
                m_isExternalFlow = true;
            }
            else
            {
                roomFloorPanel.Enabled = true;
                m_isExternalFlow = false;
            }
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// Changes the unit of the supply plenum height and asks the controller to re-present it.
        private void comboBox3_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Records the new unit and sends the unchanged value with it. The reply,
            // "UpdateSupplyPlenumHeightValue", rewrites the text box, and its TextChanged handler
            // stores the converted number.
            m_supplyPlenumHeightUnit = this.supplyPlenumHeightUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("SupplyPlenumHeightUnit", m_supplyPlenumHeightUnit);
            cmdData.Add("SupplyPlenumHeightValue", m_supplyPlenumHeight);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadSupplyPlenumHeight", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateSupplyPlenumHeightValue(Dictionary<string, object> data)
        {
            // Writes the converted value as text. The box's TextChanged handler then parses it
            // into m_supplyPlenumHeight.
            string updatedSupplyPlenumHeight = data["UpdatedSupplyPlenumHeightValue"].ToString();
            supplyPlenumHeightTextBox.Text = updatedSupplyPlenumHeight;
        }

        /// What air escapes between the floor tiles.
        private void tileLeakageButton_Click(object sender, EventArgs e)
        {
            var cmdData = new Dictionary<string, object>();
            CommandEventArgs e_cmdevent = CreateCommandEventArgs("LoadTileLeakage", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        /// What air escapes between the ceiling tiles.
        private void ceilingLeakageButton_Click(object sender, EventArgs e)
        {
            var cmdData = new Dictionary<string, object>();
            CommandEventArgs e_cmdevent = CreateCommandEventArgs("LoadCeilingLeakage", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        /// Whether supply air goes through a raised floor, with the return choices kept in step.
        private void raisedFloorRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // The return radios come in pairs, one per floor type: roomReturn with roomSupply, and
            // raisedFloorCeilingPlenum with nonRaisedFloorCeilingPlenum. A change of floor swaps
            // to the partner so the chosen return kind survives.
            if (raisedFloorRadioButton.Checked)
            {
                m_isRaisedFloor = true;
				if (roomSupply.Checked) { roomReturn.Checked = true; }
				if (nonRaisedFloorCeilingPlenum.Checked) { raisedFloorCeilingPlenum.Checked = true; }
			}
            else
            {
                m_isRaisedFloor = false;
				if (roomReturn.Checked) { roomSupply.Checked = true; }
				if (raisedFloorCeilingPlenum.Checked) { nonRaisedFloorCeilingPlenum.Checked = true; }
			}
        }

        //------------ Sets the value of dimX on change in gui -------------
        private void dimXtextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Only a value above zero is stored. For example, "0" or "-3" parse but leave
                // m_dimX unchanged, and numbersReadable later refuses them on Apply.
                if (Convert.ToDouble(dimXtextBox.Text) > 0)
                {
                    m_dimX = Convert.ToDouble(dimXtextBox.Text);
                }
            }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        //------------ Sets the value of dimZ on change in gui -------------
        private void dimZtextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (Convert.ToDouble(dimZtextBox.Text) > 0)
                {
                    m_dimZ = Convert.ToDouble(dimZtextBox.Text);
                }
            }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

		//------------ Sets the value of supplyPlenumHeight on change in gui -------------
		private void supplyPlenumHeightTextBox_TextChanged(object sender, EventArgs e)
        {			try { m_supplyPlenumHeight = Convert.ToDouble(supplyPlenumHeightTextBox.Text); }
			catch { /* Mid-typing: read wholesale at the next step. */ }		}

        //------------- Sets the value for roomHeight on change in gui ---------------------

        private void roomHeightTextBox_TextChanged(object sender, EventArgs e)
        {
            // Parses the room height, stored as m_dimY. Text that will not convert leaves the
            // previous value in place.
            try { m_dimY = Convert.ToDouble(roomHeightTextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        //------------ On Click of Apply Button change applied to the interface ---------
        private void applyButton_Click(object sender, EventArgs e)
        {
            apply();
        }

		/// The form's state back to the Model, flagged with whether the geometry changed since
		/// the last Apply. False where a number did not read.
		private bool apply()
		{
			// Stops before anything is sent. numbersReadable has already selected the tab and
			// reported the field.
			if (!numbersReadable()) { return false; }

			// Rebuilds both label types from the radios, because no handler records them as they
			// change.
			getRoomLabelling();
            var cmdData = new Dictionary<string, object>();
            // Each value is the one stored in its m_ field. These are the last readable values,
            // which numbersReadable has just confirmed match the enabled boxes.
            cmdData.Add("IsRaisedFloor", m_isRaisedFloor);
            cmdData.Add("SupplyPlenumHeight", m_supplyPlenumHeight);
            cmdData.Add("SupplyPlenumHeightUnit", m_supplyPlenumHeightUnit);
            cmdData.Add("CeilingPlenumHeight", m_ceilingPlenumHeight);
            cmdData.Add("CeilingPlenumHeightUnit", m_ceilingPlenumHeightUnit);
            cmdData.Add("IsExternalFlow", m_isExternalFlow);
            cmdData.Add("XaxisLabelType", m_xAxisLabelType);
            cmdData.Add("ZaxisLabelType", m_zAxisLabelType);
            cmdData.Add("RoomDimensionX", m_dimX);
            cmdData.Add("RoomDimensionXUnit", m_dimXUnit);
            cmdData.Add("RoomDimensionZ", m_dimZ);
            cmdData.Add("RoomDimensionZUnit", m_dimZUnit);
            cmdData.Add("RoomDimensionY", m_dimY);
            cmdData.Add("RoomDimensionYUnit", m_roomHeightUnit);
            cmdData.Add("RoomTotalHeightUnit", m_totalHeightUnit);
            cmdData.Add("TileOffsetX", m_tileOffsetX);
            cmdData.Add("TileOffsetXUnit", m_tileOffsetXUnit);
            cmdData.Add("TileOffsetZ", m_tileOffsetZ);
            cmdData.Add("TileOffsetZUnit", m_tileOffsetZUnit);
            cmdData.Add("ShowTiles", m_showTiles);
            cmdData.Add("IsAltitude", m_useAltitude);
            cmdData.Add("Altitude", m_altitude);
            cmdData.Add("AltitudeUnit", m_altitudeFromSeaLevelunit);
            cmdData.Add("Density", m_density);
            cmdData.Add("DensityUnit", m_densityUnit);
            cmdData.Add("XaxisStartIndex", m_xAxisStartIndex);
            cmdData.Add("ZaxisStartIndex", m_zAxisStartIndex);
            cmdData.Add("AdjacentRoomTemperature", m_roomAdjacentTemperature);
            cmdData.Add("AdjacentRoomTemperatureUnit", m_temperatureUnit);
            cmdData.Add("WallResistance", m_wallThermalResistance);
            cmdData.Add("WallResistanceUnit", m_WallResistanceUnit);
            cmdData.Add("TileSize", m_tileSize);
            cmdData.Add("AllWalls", this.m_allWalls);

            //---------Geometry Change Detection---------

            // Build current geometry snapshot
            currentGeometry = new GeometryState
            {
                DimX = m_dimX,
                DimZ = m_dimZ,
                IsExternalFlow = m_isExternalFlow
            };

			// Compare with previous geometry
			bool geometryChanged = HasAnyFieldChanged(
				currentGeometry,
				previousGeometry
			);

			// Add flag to command data
			cmdData.Add("isGeometryChange", geometryChanged);

            // Update previous geometry state
            previousGeometry = currentGeometry;
            //---------Geometry Change Detection---------

            var e_cmdevent = CreateCommandEventArgs("UpdateData", cmdData);
            // previousGeometry now holds this snapshot, so each Apply compares against the one
            // before. For example, changing DimX from 10 to 12 sends isGeometryChange true, and an
            // unchanged second Apply sends false.
            FireViewPropertyChanged(this, e_cmdevent);
			return true;
		}

		/// Each number an Apply sends, with the control whose text names it and whether it must
		/// be above zero.
		private (TextBox field, Control label, bool mustBePositive)[] numberFields()
		{
			// Only the two floor dimensions must be above zero. The total height box has no entry,
			// so it is never checked. The designer also uses this list to clear the footer message
			// whenever one of these boxes is edited.
			return new[] {
				(dimXtextBox, (Control)dimensionX, true), (dimZtextBox, (Control)dimensionZ, true),
				(roomHeightTextBox, (Control)roomHeight, false),
				(supplyPlenumHeightTextBox, (Control)supplyPlenumHeight, false),
				(ceilingPlenumHeightTextBox, (Control)ceilingPlenumHeight, false),
				(altitudeTextBox, (Control)altitudeRadioButton, false),
				(densityTextBox, (Control)densityRadioButton, false),
				(tileOffsetXTextBox, (Control)tileOffsetX, false),
				(tileOffsetZtextBox, (Control)tileOffsetZ, false),
				(wallResisTanceTextBox, (Control)wallResistanceLabel, false),
				(adjacentRoomTemperaturetextBox, (Control)adjacentRoomTemperaturelabel, false)};
		}

		/// Whether every enabled number field reads. A refusal selects the tab that holds the
		/// field, names it in the footer and puts the cursor in it.
		private bool numbersReadable()
		{
			// The order of this list decides which field is reported when several fail: the first
			// one found wins.
			foreach (var field in numberFields()) {
				// Control.Enabled is false when any parent is disabled. So the wall fields are
				// skipped while adjacentRoomFields is off, and whichever of altitude or density is
				// unselected is skipped too.
				if (!field.field.Enabled) { continue; }
				// Written as !(value > 0) so that a parsed NaN also fails for a field that must be
				// positive.
				if (!double.TryParse(field.field.Text, out double value)
					|| (field.mustBePositive && !(value > 0))) {
					// Walks up from the field to its TabPage so the refusal is visible, even when
					// the field sits on a tab that is not showing.
					for (Control group = field.field.Parent; group != null; group = group.Parent) {
						if (group is TabPage page) { tabControl1.SelectedTab = page; break; }
					}
					// For example, an empty Size along X box reports "Size along X needs a number
					// above 0." For the altitude and density fields the radio's text names the
					// value.
					m_problem.Text = field.label.Text + (field.mustBePositive
						? " needs a number above 0." : " needs a number.");
					field.field.Focus(); field.field.SelectAll();
					return false;
				}
			}
			// Clears any message left from an earlier refusal once every field reads.
			m_problem.Text = string.Empty;
			return true;
		}

		//--------- Changes the unit of dimX on changing the unit in the combo box ----
		private void dimensionXUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The same round trip as for the supply plenum. The reply, "UpdateDimXValue", puts the
            // converted value back into dimXtextBox.
            m_dimXUnit = dimensionXUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("DimXUnit", m_dimXUnit);
            cmdData.Add("DimXValue", m_dimX);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadDimX", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateDimXValue(Dictionary<string, object> data)
        {
            // Setting the text fires dimXtextBox_TextChanged, which stores the value only if it is
            // above zero.
            string updatedDimXValue = data["UpdatedDimXValue"].ToString();
            this.dimXtextBox.Text = updatedDimXValue;
        }

        //--------- Changes the unit of dimZ on changing the unit in the combo box ----

        private void dimensionZUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            m_dimZUnit = dimensionZUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("DimZUnit", m_dimZUnit);
            cmdData.Add("DimZValue", m_dimZ);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadDimZ", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateDimZValue(Dictionary<string, object> data)
        {
            string updatedDimZValue = data["UpdatedDimZValue"].ToString();
            this.dimZtextBox.Text = updatedDimZValue;
        }

        //--------- Changes the unit of roomHeight on changing the unit in the combo box ----

        private void roomHeightUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The room height goes out under the name "ReloadDimY", and the reply comes back as
            // "UpdateRoomHeightValue".
            m_roomHeightUnit = roomHeightUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("RoomHeightUnit", m_roomHeightUnit);
            cmdData.Add("RoomHeightValue", m_dimY);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadDimY", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateRoomHeightValue(Dictionary<string, object> data)
        {
            string updatedRoomHeightValue = data["UpdatedRoomHeightValue"].ToString();
            this.roomHeightTextBox.Text = updatedRoomHeightValue;
        }


        //--------- Changes the unit of ceilingplenumHeight on changing the unit in the combo box ----
        private void ceilingPlenumHeightUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            m_ceilingPlenumHeightUnit = ceilingPlenumHeightUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("CeilingHeightUnit", m_ceilingPlenumHeightUnit);
            cmdData.Add("CeilingHeightValue", m_ceilingPlenumHeight);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadCeilingHeight", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateCeilingHeight(Dictionary<string, object> data)
        {
            string updatedCeilingHeightValue = data["UpdatedCeilingHeightValue"].ToString();
            this.ceilingPlenumHeightTextBox.Text = updatedCeilingHeightValue;
        }

        //--------- Changes the unit of ToatalHeight on changing the unit in the combo box ----
        private void totalHeightUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The total height box cannot be edited, so this conversion is the only way its
            // displayed value changes apart from "UpdateRoomData".
            m_totalHeightUnit = totalHeightUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("RoomTotalHeightUnit", m_totalHeightUnit);
            cmdData.Add("RoomTotalHeightValue", m_totalHeight);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadTotalHeight", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);

        }

        private void updateTotalHeight(Dictionary<string, object> data)
        {
            string updatedTotalHeightValue = data["UpdatedTotalHeightValue"].ToString();
            this.totalHeightTextBox.Text = updatedTotalHeightValue;
        }

        //--------- Changes the unit of TileOffsetX on changing the unit in the combo box ----

        private void tileOffsetXUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            m_tileOffsetXUnit = tileOffsetXUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("TileOffsetXUnit", m_tileOffsetXUnit);
            cmdData.Add("TileOffsetXValue", m_tileOffsetX);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadTileOffsetX", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateTileOffsetX(Dictionary<string, object> data)
        {
            string updatedTileOffsetXValue = data["UpdatedTileOffsetXValue"].ToString();
            this.tileOffsetXTextBox.Text = updatedTileOffsetXValue;
        }


        //--------- Changes the unit of TileOffsetZ on changing the unit in the combo box ----

        private void tileOffsetZUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            m_tileOffsetZUnit = tileOffsetZUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("TileOffsetZUnit", m_tileOffsetZUnit);
            cmdData.Add("TileOffsetZValue", m_tileOffsetZ);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadTileOffsetZ", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateTileOffsetZ(Dictionary<string, object> data)
        {
            string updatedTileOffsetZValue = data["UpdatedTileOffsetZValue"].ToString();
            this.tileOffsetZtextBox.Text = updatedTileOffsetZValue;
        }

        //--------- Changes the unit of AltitudeFromSeaLevel on changing the unit in the combo box ----
        private void altitudeComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Sends the altitude even when density is the chosen option.
            m_altitudeFromSeaLevelunit = altitudeComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("AltitudeFromSeaLevelUnit", m_altitudeFromSeaLevelunit);
            cmdData.Add("AltitudeFromSeaLevelValue", m_altitude);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadAltitudeFromSeaLevel", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateAltitudeFromSeaLevel(Dictionary<string, object> data)
        {
            string updatedAltitudeFromSeaLevelValue = data["UpdatedAltitudeFromSeaLevelValue"].ToString();
            this.altitudeTextBox.Text = updatedAltitudeFromSeaLevelValue;
        }

        //--------- Changes the unit of density on changing the unit in the combo box ----

        private void densityComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            m_densityUnit = densityComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("DensityUnit", m_densityUnit);
            cmdData.Add("DensityValue", m_density);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadDensity", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateDensity(Dictionary<string, object> data)
        {
            string updatedDensityValue = data["UpdatedDensityValue"].ToString();
            this.densityTextBox.Text = updatedDensityValue;
        }

        //-------- Changes the unit of temperature on changing the unit in the combo box ----

        private void adjacentRoomTempUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Sends the temperature whether or not the wall fields are enabled.
            m_temperatureUnit = adjacentRoomTempUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("AdjacentRoomTempUnit", m_temperatureUnit);
            cmdData.Add("AdjacentRoomTempValue", m_roomAdjacentTemperature);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadAdjacentRoomTemperature", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateAdjacentRoomTemperature(Dictionary<string, object> data)
        {
            string updatedAdjacentRoomTemperature = data["UpdatedAdjacentRoomTemperatureValue"].ToString();
            this.adjacentRoomTemperaturetextBox.Text = updatedAdjacentRoomTemperature;
        }

        //-------- Changes the unit of Wall Thermal Resistance on changing the unit in the combo box ----
        private void wallResistanceUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The reply, "UpdateThermalResistance", rewrites wallResisTanceTextBox with the
            // converted value.
            m_WallResistanceUnit = wallResistanceUnitComboBox.Text;
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("WallThermalResistanceUnit", m_WallResistanceUnit);
            cmdData.Add("WallThermalResistanceValue", m_wallThermalResistance);

            CommandEventArgs e_cmdevent = CreateCommandEventArgs("ReloadWallThermalResistance", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void updateThermalResistance(Dictionary<string, object> data)
        {
            string updatedWallThermalResistanceValue = data["UpdatedWallThermalResistanceValue"].ToString();
            this.wallResisTanceTextBox.Text = updatedWallThermalResistanceValue;
        }

		//---------- Changes the value in the interface for ceilingPlenumHeight ---------
		private void ceilingPlenumHeightTextBox_TextChanged(object sender, EventArgs e)
		{
			// Parses the ceiling plenum height. Text that will not convert leaves the previous
			// value in place.
			try { m_ceilingPlenumHeight = Convert.ToDouble(ceilingPlenumHeightTextBox.Text); }
			catch { /* Mid-typing: read wholesale at the next step. */ }
		}

		private void totalHeightTextBox_TextChanged(object sender, EventArgs e)
		{
			// This box is disabled in the designer, so only the model's replies change this value.
			try { m_totalHeight = Convert.ToDouble(totalHeightTextBox.Text); }
			catch { /* Mid-typing: read wholesale at the next step. */ }
		}

        //---------- Changes the value in the interface for tileOffsetX ---------

        private void tileOffsetXTextBox_TextChanged(object sender, EventArgs e)
        {
            try { m_tileOffsetX = Convert.ToDouble(tileOffsetXTextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        //---------- Changes the value in the interface for tileOffsetZ ---------

        private void tileOffsetZtextBox_TextChanged(object sender, EventArgs e)
        {
            try { m_tileOffsetZ = Convert.ToDouble(tileOffsetZtextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        //---------- Changes the value in the interface for altitude ---------
        private void altitudeTextBox_TextChanged(object sender, EventArgs e)
        {
            try { m_altitude = Convert.ToDouble(altitudeTextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        //---------- Changes the value in the interface for density ---------
        private void densityTextBox_TextChanged(object sender, EventArgs e)
        {
            try { m_density = Convert.ToDouble(densityTextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        private void xaxisLabelIncreasing_CheckedChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Enables whichever start field matches the chosen kind for X: the letter box or the
        /// number box.
        /// </summary>
        private void alphaXRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (alphaXRadioButton.Checked)
            {
                numericUpDownX.Enabled = false;
                xAlphaTextBox.Enabled = true;
            }
            else
            {
                xAlphaTextBox.Enabled = false;
                numericUpDownX.Enabled = true;
            }
        }

       

        //------- Reads the label types back from the form, for apply --------
        private void getRoomLabelling()
        {
            // Exactly one direction and one kind radio are checked per axis, so one of the four
            // assignments applies. If none were checked, the previous type would stay.
            if (xaxisLabelIncreasing.Checked && alphaXRadioButton.Checked)
            {
                m_xAxisLabelType = "Alphabet";
            }
            if (xaxisLabelIncreasing.Checked && numericXRadioButton.Checked)
            {
                m_xAxisLabelType = "Integer";
            }
            if (xaxisLabelDecreasing.Checked && alphaXRadioButton.Checked)
            {
                m_xAxisLabelType = "AlphabetReverse";
            }
            if (xaxisLabelDecreasing.Checked && numericXRadioButton.Checked)
            {
                m_xAxisLabelType = "IntegerReverse";
            }
            if (zaxisLabelIncreasing.Checked && alphaZRadioButton.Checked)
            {
                m_zAxisLabelType = "Alphabet";
            }
            if (zaxisLabelIncreasing.Checked && numericZRadioButton.Checked)
            {
                m_zAxisLabelType = "Integer";
            }
            if (zaxisLabelDecreasing.Checked && alphaZRadioButton.Checked)
            {
                m_zAxisLabelType = "AlphabetReverse";
            }
            if (zaxisLabelDecreasing.Checked && numericZRadioButton.Checked)
            {
                m_zAxisLabelType = "IntegerReverse";
            }
        }

        /// <summary>
        /// Parses the wall thermal resistance. Text that will not convert leaves the previous value
        /// in place.
        /// </summary>
        private void wallResisTanceTextBox_TextChanged(object sender, EventArgs e)
        {
            try { m_wallThermalResistance = Convert.ToDouble(wallResisTanceTextBox.Text); }
            catch { /* Mid-typing: read wholesale at the next step. */ }
        }

        //----------- Sets the value of all walls to true ----------

        private void AllWallsCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Enabling the panel also puts its two fields back into the numbersReadable check.
            if (AllWallsCheckBox.Checked)
            {
                m_allWalls = true;
                adjacentRoomFields.Enabled = true;
            }
            else
            {
                m_allWalls = false;
                adjacentRoomFields.Enabled = false;
            }
        }

        /// <summary>
        /// Acts only on becoming checked. When altitude is unchecked, densityRadioButton's handler
        /// does the matching work.
        /// </summary>
        private void altitudeRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (altitudeRadioButton.Checked)
            {
                altitudeTextBox.Enabled = true;
                densityTextBox.Enabled = false;
                m_useAltitude = true;
            }
        }

        private void densityRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (densityRadioButton.Checked)
            {
                altitudeTextBox.Enabled = false;
                densityTextBox.Enabled = true;
                m_useAltitude = false;
            }
        }

        /// <summary>
        /// Return through the room over a raised floor needs no ceiling plenum, so its height is
        /// zeroed and locked while the supply plenum is opened for editing.
        /// </summary>
        private void roomReturn_CheckedChanged(object sender, EventArgs e)
        {
            if (roomReturn.Checked)
            {
                supplyPlenumHeightTextBox.Text = m_supplyPlenumHeight.ToString();
                raisedFloorRadioButton.Checked = true;
                ceilingPlenumHeightTextBox.Text = "0.0";
                ceilingPlenumHeightTextBox.Enabled = false;
                supplyPlenumHeightTextBox.Enabled = true;
            }
        }

        /// <summary>
        /// Only the exact texts "0" and "0.0" are replaced. For example, "0.00" stays zero. The
        /// replacement fires TextChanged, which stores 0.4572, so writing m_ceilingPlenumHeight
        /// back just below keeps that value.
        /// </summary>
        private void raisedFloorCeilingPlenum_CheckedChanged(object sender, EventArgs e)
        {
            if (raisedFloorCeilingPlenum.Checked)
            {
				// A ceiling plenum of zero becomes 0.4572 m (1.5 ft).
				if (ceilingPlenumHeightTextBox.Text == "0" || ceilingPlenumHeightTextBox.Text == "0.0")
                {
                    ceilingPlenumHeightTextBox.Text = "0.4572";
                }
                supplyPlenumHeightTextBox.Enabled = true;
                supplyPlenumHeightTextBox.Text = m_supplyPlenumHeight.ToString();
                ceilingPlenumHeightTextBox.Text = m_ceilingPlenumHeight.ToString();
                raisedFloorRadioButton.Checked = true;
                ceilingPlenumHeightTextBox.Enabled = true;
            }
        }

		/// <summary>
		/// Fires both when this radio is checked and when it is unchecked, so it branches on the
		/// raised-floor radio rather than on itself.
		/// </summary>
		private void nonRaisedFloorRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // Switching to a raised floor puts 0.4572 in the supply plenum box. Its TextChanged
            // handler stores that value as m_supplyPlenumHeight.
            if (raisedFloorRadioButton.Checked)
            {
                supplyPlenumHeightTextBox.Text = "0.4572";
                m_isRaisedFloor = true;
				if (roomSupply.Checked) { roomReturn.Checked = true; }
				if (nonRaisedFloorCeilingPlenum.Checked) { raisedFloorCeilingPlenum.Checked = true; }
			}
            else
            {
                m_isRaisedFloor = false;
                if (roomReturn.Checked) { roomSupply.Checked = true; }
				if (raisedFloorCeilingPlenum.Checked) { nonRaisedFloorCeilingPlenum.Checked = true; }
			}
            // Without a raised floor there is no supply plenum. The height is zeroed and the box
            // disabled, so numbersReadable skips it.
            if (nonRaisedFloorRadioButton.Checked)
            {
                m_supplyPlenumHeight = 0;
                supplyPlenumHeightTextBox.Text = "0.0";
                supplyPlenumHeightTextBox.Enabled = false;
            }
        }

        /// <summary>
        /// Return through the room without a raised floor needs neither plenum. The ceiling height
        /// is zeroed and locked here, and checking the non-raised floor does the same for the
        /// supply plenum.
        /// </summary>
        private void roomSupply_CheckedChanged(object sender, EventArgs e)
        {
            if (roomSupply.Checked)
            {
                m_supplyPlenumHeight = 0;
                nonRaisedFloorRadioButton.Checked = true;
                ceilingPlenumHeightTextBox.Text = "0.0";
                ceilingPlenumHeightTextBox.Enabled = false;
            }
        }

        /// <summary>
        /// Handles a zero height the same way as the raised-floor version: "0" or "0.0" becomes
        /// 0.4572, which is then stored and written back. The supply plenum is zeroed and locked.
        /// </summary>
        private void nonRaisedFloorCeilingPlenum_CheckedChanged(object sender, EventArgs e)
        {
            if (nonRaisedFloorCeilingPlenum.Checked)
            {
				// A ceiling plenum of zero becomes 0.4572 m (1.5 ft).
				if (ceilingPlenumHeightTextBox.Text == "0" || ceilingPlenumHeightTextBox.Text == "0.0")
                {
                    ceilingPlenumHeightTextBox.Text = "0.4572";
                }
                ceilingPlenumHeightTextBox.Text = m_ceilingPlenumHeight.ToString();
                nonRaisedFloorRadioButton.Checked = true;
                supplyPlenumHeightTextBox.Text = "0.0";
                supplyPlenumHeightTextBox.Enabled = false;
                ceilingPlenumHeightTextBox.Enabled = true;
            }
        }

        /// <summary>
        /// The total height is always refreshed. Room dimensions are taken from the data only while
        /// external flow is on, and the external flow button's enabled state follows the check box.
        /// </summary>
        private void updateRoomData(Dictionary<string, object> data)
        {
            totalHeightTextBox.Text = data["UpdatedRoomTotalHeight"].ToString();
            if (isExternalFLow.Checked)
            {
                externalFlowButton.Enabled = true;
                dimXtextBox.Text = data["updatedRoomDimX"].ToString();
                dimZtextBox.Text = data["updatedRoomDimZ"].ToString();
                roomHeightTextBox.Text = data["updatedRoomDimY"].ToString();
            }
            else
            {
                externalFlowButton.Enabled = false;
            }
        }

        //-------------- Textbox change value handlers -------
        private void xAlphaTextBox_TextChanged(object sender, EventArgs e)
        {
            // Sets the X start index from the X letter field. Text that is not a letter keeps the
            // previous index.
            int index = letterIndex(xAlphaTextBox.Text);
            if (index >= 0) { m_xAxisStartIndex = index; }
        }

        private void numericUpDownX_ValueChanged(object sender, EventArgs e)
        {
            // The number box counts from 1 and the index from 0. For example, a value of 3 gives
            // index 2.
            m_xAxisStartIndex = (int)numericUpDownX.Value - 1;
        }

        private void numericUpDownZ_ValueChanged(object sender, EventArgs e)
        {
            m_zAxisStartIndex = (int)numericUpDownZ.Value - 1;
        }

        private void alphaZRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // The field that cannot be used greys out.
            if (alphaZRadioButton.Checked)
            {
                numericUpDownZ.Enabled = false;
                zAlphaTextBox.Enabled = true;
            }
            else
            {
                zAlphaTextBox.Enabled = false;
                numericUpDownZ.Enabled = true;
            }
        }

        private void numericXRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // The field that cannot be used greys out.
            if (alphaXRadioButton.Checked)
            {
                numericUpDownX.Enabled = false;
                xAlphaTextBox.Enabled = true;
            }
            else
            {
                xAlphaTextBox.Enabled = false;
                numericUpDownX.Enabled = true;
            }
        }

        /// <summary>
        /// Mirrors the check box into m_showTiles, which Apply sends.
        /// </summary>
        private void showTilesCheckBox_CheckedChanged(object sender, EventArgs e)
        {

            if (showTilesCheckBox.Checked)
            {
                m_showTiles = true;
            }
            else
            {
                m_showTiles = false;
            }
        }

        //----------- This function calls for the renaming of the room's name -------------

        private void roomNameTextBox_TextChanged(object sender, EventArgs e)
        {
            m_roomName = roomNameTextBox.Text;
        }

        private void RenameButton_Click(object sender, EventArgs e)
        {
            // Setting the text fires roomNameTextBox_TextChanged, so m_roomName already holds the
            // text returned by paraAllignedName when the command is built.
            roomNameTextBox.Text = paraAllignedName(roomNameTextBox.Text);
            var cmdData = new Dictionary<string, object>();
            cmdData.Add("RoomUpdatedName", m_roomName);
            CommandEventArgs e_cmdevent = CreateCommandEventArgs("UpdateRoomName", cmdData);
            FireViewPropertyChanged(this, e_cmdevent);
        }

        private void twobytwo_CheckedChanged(object sender, EventArgs e)
        {
            // Each tile radio fires when it is checked and when it is unchecked. Both handlers
            // give the same answer: 0.6096 for the 2 ft tile, 0.6 for the 60 cm one.
            if (twobytwo.Checked) { m_tileSize = 0.6096; } // 24 in
            else { m_tileSize = 0.6; }                     // changed to 60 cm square tiles
        }

        private void sixtybysixty_CheckedChanged(object sender, EventArgs e)
        {
            if (sixtybysixty.Checked) { m_tileSize = 0.6; } // changed to 60 cm square tiles.
            else { m_tileSize = 0.6096; }                   // change to 24 in
        }

		private void buttonClose_Click(object sender, EventArgs e)
		{
			// A refusal keeps the window open.
			if (apply()) { Close(); }
		}

		// Ctrl+Enter is OK.
		protected override bool ProcessDialogKey(Keys keyData)
		{
			// Keys.Return and Keys.Enter are the same value. Ctrl+Enter runs OK, which applies and
			// closes only if every number reads.
			if (keyData == (Keys.Control | Keys.Return))
			{
				buttonClose_Click(buttonClose, EventArgs.Empty);
				return true;
			}
			// Within the name field, Enter is Rename.
			if (keyData == Keys.Enter && roomNameTextBox.Focused)
			{
				RenameButton_Click(RenameButton, EventArgs.Empty);
				return true;
			}
			// Any other key goes to the base handling. That includes Esc, which the form's
			// CancelButton maps to Cancel.
			return base.ProcessDialogKey(keyData);
		}

        private void syncReturnChoices(object sender, EventArgs e)
        {
            // Only the return pair for the current floor type stays visible. It runs on every
            // change of the raised-floor radio and once at the end of InitializeComponent.
            bool onFloor = raisedFloorRadioButton.Checked;
            roomReturn.Visible = onFloor;
            raisedFloorCeilingPlenum.Visible = onFloor;
            roomSupply.Visible = !onFloor;
            nonRaisedFloorCeilingPlenum.Visible = !onFloor;
        }

        /// A hairline under the header.
        private void m_header_Paint(object sender, PaintEventArgs e)
        {
            // Draws one pixel line along the header's last row, using a pen that the using block
            // disposes.
            using (var rule = new System.Drawing.Pen(DaylightTheme.Hairline)) {
                e.Graphics.DrawLine(rule, 0, m_header.Height - 1, m_header.Width, m_header.Height - 1);
            }
        }

        /// A hairline over the footer.
        private void m_footer_Paint(object sender, PaintEventArgs e)
        {
            // Draws one pixel line along the footer's first row, using a pen that the using block
            // disposes.
            using (var rule = new System.Drawing.Pen(DaylightTheme.Hairline)) {
                e.Graphics.DrawLine(rule, 0, 0, m_footer.Width, 0);
            }
        }

        #endregion

    }
}
