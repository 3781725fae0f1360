/*
 * Represents a CRAC unit as a comm. Its descriptive settings, such as maker, model, fluid, flow
 * type, plane and fitted options, are kept in plain fields exposed as state properties. Everything
 * else lives in named child comms that the constructor registers with Add and that typed
 * properties fetch back by the same string key, casting this[key]. So any key an accessor uses
 * must match the Add string exactly. Setting State first empties the Supplies and Returns
 * containers and then hands the value to the base comm. A static constructor prepares the move
 * data once for the type, and the methods marked LaunchableMethod report the flow type and
 * front-flow direction.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Welvoro.RSFLib;
using System.Reflection;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm;
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// This comm is for cracs.
    /// </summary>
	public partial class Crac : GeometryBrickComm
	{
		/// <summary>The maker of this CRAC.</summary>
		protected string m_makerName;
		/// <summary>The fluid type of this CRAC.</summary>
		protected string m_fluidType;
		/// <summary>The model of this CRAC.</summary>
		protected string m_modelName;
        /// <summary>The model group of this CRAC.</summary>
        protected string m_modelGroupName;
        /// <summary>The revision id of this CRAC.</summary>
        protected string m_modelRevision;
        /// <summary>The flow type of this CRAC.</summary>
        protected FlowType m_flowType;
        /// <summary>Determines whether this crac has a hot-aisle turning vane.</summary>
        protected bool m_hasTurningVane;
        /// <summary>Determines whether this crac has plug fans.</summary>
        protected bool m_hasPlugFan;
        /// <summary>The CRAC plane.</summary>
        CracPlane m_cracPlane;
        VariableFrequencyDriveDataItem m_vfdDataItem;
        /// <summary>
        /// Backing field for HighlightCrac; it starts false and has no StatePropertyAttribute,
        /// unlike the CRAC properties further down.
        /// </summary>
        bool m_highlightCrac = false;

        /// <summary>Get/set whether or not to flip the crac.</summary>
        private bool m_useReturnPosition;
        /// <summary>Expect a raised floor.</summary>
        protected bool m_expectRaisedFloor; protected bool m_isVFDInitialised = true;
        /// <summary>Expect a ceiling return.</summary>
        protected bool m_expectCelingReturn;
        /// <summary>Whether or not to force the front flow.</summary>
        protected bool m_forceFrontFlow;
        /// <summary>The parent data assessment group.</summary>
        protected Welvoro.CoolSim.Interfaces.IDataAssessmentGroup m_dataAssesementGroup;

        /// <summary>
        /// Shared by every Crac rather than held per instance. The static constructor calls
        /// initializeMoveData once, before the first instance is created or any static member is
        /// touched.
        /// </summary>
        private static Dictionary<FlowType, List<CBPair<CBTriple<double>, CBTriple<double>>>> m_moveData;
        /// <summary>
        /// The GraphicsObject override returns this field directly, so that getter yields null
        /// until the field is assigned; the constructor here does not set it.
        /// </summary>
        protected BoxObject m_go;
        private bool isEnable;
        public int m_noOfFanCurves = 7;

        /// <summary>
        /// Reads the IntegerComm registered as "Sensor Type" and converts its Value through int to
        /// the enum. C# enum casts do not range-check, so an integer with no matching SensorType
        /// member still converts without error. The setter writes the enum's integer back into the
        /// same child.
        /// </summary>
        public SensorType SensorsType
        {
            get
            {
                return (SensorType)(int)((IntegerComm)this["Sensor Type"]).Value;
            }
            set { ((IntegerComm)this["Sensor Type"]).Value = (int)value; }
        }

        /// <summary>
        /// Same pattern as SensorsType, stored in the IntegerComm under "Trigger Criteria".
        /// </summary>
        public TriggerCriteria TrigCriteria
        {
            get { return (TriggerCriteria)(int)((IntegerComm)this["Trigger Criteria"]).Value; }
            set { ((IntegerComm)this["Trigger Criteria"]).Value = (int)value; }
        }

        /// <summary>
        /// The getter casts the child stored under "Connected Guid List". The setter replaces that
        /// child object itself rather than copying values into the existing list.
        /// </summary>
        public StringListComm AttachedSensorsGUID
        {
            get
            {
                return (StringListComm)this["Connected Guid List"];
            }
            set
            {
                this["Connected Guid List"] = value;
            }
        }

        public bool HighlightCrac
        {
            get { return m_highlightCrac; }
            set {m_highlightCrac=value;}
        }

        /// <summary>
        /// Backed by m_isVFDInitialised, which its field initializer starts at true.
        /// </summary>
        public bool VFDInitialised
        {
            get { return m_isVFDInitialised; }
            set { m_isVFDInitialised = value; }
        }

        /// <summary>
        /// Builds, by string concatenation, expression text that calls
        /// app.GetPreferredDisplayString on SizeX and on SizeZ as "Length" values and joins the two
        /// results with ', '. The code here only defines the text and never evaluates it.
        /// </summary>
        public const string SizeExpression = "app.GetPreferredDisplayString(SizeX, \"Length\", context) + ', '" +
            " + app.GetPreferredDisplayString(SizeZ, \"Length\", context)";


        #region CRAC Properties
        /// <summary>
		/// The maker of this model.
		/// </summary>
		[StatePropertyAttribute(FieldTypes.Text)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description("The maker of this model.")]
		public virtual string MakerName
		{
			get { return m_makerName;}
			set { m_makerName = value;}
		}
        /// <summary>
        /// The fluid type of this model.
        /// Types can be simple like R134, R22, R12, etc. or more complicated with new blends.
        /// </summary>
        [StatePropertyAttribute(FieldTypes.Text)]
        [System.ComponentModel.Category("CRAC")]
        [System.ComponentModel.Description("The fluid type of this model.")]
        public virtual string FluidType
        {
            get { return m_fluidType; }
            set { m_fluidType = value; }
        }
        /// <summary>
		/// The model of this CRAC.
		/// </summary>
		[StatePropertyAttribute(FieldTypes.Text)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description("The model of this CRAC.")]
		public virtual string ModelName
		{
			get { return m_modelName;}
			set { m_modelName = value;}
		}
        /// <summary>
		/// The model group of this CRAC.
		/// </summary>
		[StatePropertyAttribute(FieldTypes.Text)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description("The model group of this CRAC.")]
        public virtual string ModelGroupName
        {
            get { return m_modelGroupName; }
            set { m_modelGroupName = value; }
        }
        /// <summary>
        /// The revision id of this model.
        /// </summary>
        [StatePropertyAttribute(FieldTypes.Text)]
        [System.ComponentModel.Category("CRAC")]
        [System.ComponentModel.Description("The revision id of this model.")]
		public virtual string ModelRevision
		{
			get { return m_modelRevision;}
			set { m_modelRevision = value;}
		}
		[StatePropertyAttribute(FieldTypes.Boolean)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description(".")]
		public virtual bool ExpectRaisedFloor
		{
			get { return m_expectRaisedFloor; }
			set { m_expectRaisedFloor = value; }
		}

		[StatePropertyAttribute(FieldTypes.Boolean)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description(".")]
		public virtual bool ExpectCeilingReturn
		{
			get { return m_expectCelingReturn; }
			set { m_expectCelingReturn = value; }
		}
		[StatePropertyAttribute(FieldTypes.Boolean)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description(".")]
		public virtual bool UseTurningVane
		{
			get { return m_hasTurningVane; }
			set { m_hasTurningVane = value; }
		}
		[StatePropertyAttribute(FieldTypes.Boolean)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description(".")]
		public virtual bool UsePlugFan
		{
			get { return m_hasPlugFan; }
			set { m_hasPlugFan = value; }
		}
		/// <summary>
		/// Unlike the other boolean options, which start false, this one defaults to true because
		/// the constructor sets m_useReturnPosition before any children are added.
		/// </summary>
		[StatePropertyAttribute(FieldTypes.Boolean)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description(".")]
        public virtual bool UseReturnPosition
		{
            get { return m_useReturnPosition; }
            set { m_useReturnPosition = value; }
		}
		/// <summary>
		/// The crac plane.
		/// </summary>
		[StatePropertyAttribute(FieldTypes.Text)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description("The crac plane.")]
		public virtual CracPlane Plane
		{
			get { return m_cracPlane; }
			set { m_cracPlane = value; }
		}

		/// <summary>
		/// The flow type.
		/// </summary>
		[StatePropertyAttribute(FieldTypes.Text)]
		[System.ComponentModel.Category("CRAC")]
		[System.ComponentModel.Description("The flow type.")]
		public virtual FlowType Flow
		{
			get{ return m_flowType;}
			set{ m_flowType = value;}
		}
		/// <summary>
		/// From here on, each accessor casts this[key] to a fixed type. The key must match the
		/// string used by Add in the constructor, and the stored child must be of that type, or the
		/// cast fails.
		/// </summary>
		public DoubleComm AutodistributeSpacing
		{
			get {return (DoubleComm)this["Autodistribute Spacing"];}
		}
		public BoolComm ReversedFlow
		{
			get {return (BoolComm)this["Reversed Flow"];}
		}

		public BoolComm FlowDirectionsLocked
		{
			get {return (BoolComm)this["Flow Directions Locked"];}
		}
		public BoolComm FanOn
		{
			get {return (BoolComm)this["Fan On"];}
		}
		public BoolComm CoilOn
		{
			get {return (BoolComm)this["Coil On"];}
		}
		public BoolComm FillReturns
		{
			get {return (BoolComm)this["Fill Returns"];}
		}
		public BoolComm FillSupplies
		{
			get {return (BoolComm)this["Fill Supplies"];}
		}
		public BoolComm CeilingExtension
		{
			get {return (BoolComm)this["Ceiling Extension"];}
		}
		public NormalVectorComm FlowDirection
		{
			get {return (NormalVectorComm)this["Flow Direction"];}
		}
		public NormalVectorComm FrontFlowDirection
		{
			get {return (NormalVectorComm)this["Front Flow Direction"];}
		}
        public NormalVectorComm UpFlowDirection
        {
            get { return (NormalVectorComm)this["Up Flow Direction"]; }
        }
		public SupplyReturnContainer Returns
		{
			get {return (SupplyReturnContainer)this["Returns"];}
		}
		public SupplyReturnContainer Supplies
		{
			get {return (SupplyReturnContainer)this["Supplies"];}
		}
		public TurningVaneContainer TurningVanes
		{
			get {return (TurningVaneContainer)this["Turning Vanes"];}
		}
		public PerformanceData Performance
		{
			get {return (PerformanceData)this["Performance Data"];}
		}

		public FanCurveData FanCurveData
		{
			get { return (FanCurveData)this["Fan Curve Data"]; }
		}
		public FanCurveDataItem FanCurveDataItem
		{
			get { return (FanCurveDataItem)this["Fan Curve Data Item"]; }
		}
        public BoolComm Return
        {
            get { return (BoolComm)this["Return"];}
        }
        public BoolComm Supply
        {
            get { return (BoolComm)this["Supply"];}
        }
        public PlugFanContainer PlugFans
        {
            get { return (PlugFanContainer)this["Plug Fans"]; }
        }
        public DoubleComm CeilingExtensionHeight
        {
            get { return (DoubleComm)this["Ceiling Extension Height"]; }
        }
        /// <summary>
        /// The setter swaps in a whole new child under "VFD Data", so references taken earlier from
        /// the getter keep pointing at the replaced object.
        /// </summary>
        public VariableFrequencyDriveData VariableFrequencyDriveData
        {
            get { return (VariableFrequencyDriveData)this["VFD Data"]; }
            set { this["VFD Data"] = value; }
        }
        public VariableFrequencyDriveDataItem VariableFrequencyDriveDataItem
        {
            get { return (VariableFrequencyDriveDataItem)this["VFD Data Item"]; }
            set { this["VFD Data Item"] = value; }
        }
		#endregion

        /// <summary>
        /// Checks that Legacy is non-null and contains the key before indexing it, and returns null
        /// in either missing case, so callers must test the result.
        /// </summary>
        public IContainerComm LegacyReturnModule
        {
            get
            {
                if (Legacy != null && Legacy.Contains("CRAC Return Module"))
                    return (IContainerComm)Legacy["CRAC Return Module"];
                else
                    return null;
            }
        }

        /// <summary>
        /// Same guard as LegacyReturnModule, using the "CRAC Supply Module" key.
        /// </summary>
        public IContainerComm LegacySupplyModule
        {
            get
            {
                if (Legacy != null && Legacy.Contains("CRAC Supply Module"))
                    return (IContainerComm)Legacy["CRAC Supply Module"];
                else
                    return null;
            }
        }
        #region GraphicsObject
        /// <summary>
        /// the GraphicsObject used to describe this comm.
        /// </summary>
        public override GraphicsObject GraphicsObject
        {
            get { return m_go; }
        }
		#endregion /*End GraphicsObject*/

        #region Supply Return Cooling Method variables

        /// <summary>
        /// Get the CRAC cooling method.
        /// </summary>
        public IntegerComm CoolingMethod
        {
            get { return (IntegerComm)this["Cooling Method"]; }
        }

        public IntegerComm AirFlowSpecificationMethod
        {
            get { return (IntegerComm)this["Air Flow Specification Method"]; }
        }

        public IntegerComm VFDSetPoint
        {
            get { return (IntegerComm)this["VFD Set Point"]; }
        }

        /// <summary>
        /// Get the CRAC cooling method.
        /// </summary>
        public CracCoolingMethod Method
        {
            // Views the same "Cooling Method" IntegerComm that CoolingMethod returns, as a
            // CracCoolingMethod. The constructor stores 3, so a new Crac reads back
            // (CracCoolingMethod)3 here.
            get { return (CracCoolingMethod)(int)(((IntegerComm)this["Cooling Method"]).Value); }
            set { ((IntegerComm)this["Cooling Method"]).Value = (int)value; }
        }

        public DoubleComm FlowRate
        {
            get { return (DoubleComm)this["Flow Rate"]; }
        }


        public DoubleComm ThermostatTemperature
        {
            get { return (DoubleComm)this["Thermostat Temperature"]; }
        }

        public DoubleComm CoolingCapacity
        {
            get { return (DoubleComm)this["Cooling Capacity"]; }
        }


        public DoubleComm TemperatureDrop
        {
            get { return (DoubleComm)this["Temperature Drop"]; }
        }

        public DoubleComm SupplyTemperature
        {
            get { return (DoubleComm)this["Supply Temperature"]; }
        }

        public DoubleComm ReturnTemperature
        {
            get { return (DoubleComm)this["Return Temperature"]; }
        }

        public DoubleComm SupplyFanStaticPressure
        {
            get { return (DoubleComm)this["Supply Fan Static Pressure"]; }
        }

        public DoubleComm SupplyFanEfficiency
        {
            get { return (DoubleComm)this["Supply Fan Efficiency"]; }
        }

        /// <summary>
        /// The key is spelled "Minimun Fan Fraction" both here and in the constructor; both
        /// spellings have to change together.
        /// </summary>
        public DoubleComm MinimunFanFraction
        {
            get { return (DoubleComm)this["Minimun Fan Fraction"]; }
        }

        /// <summary>
        /// This and the other AHU keys are added only when the current package had no child named
        /// "Report" at construction time, so a Crac built otherwise does not have these children.
        /// </summary>
        public DoubleComm AHUFlowRate
        {
            get { return (DoubleComm)this["AHU Flow Rate"]; }
        }

        public DoubleComm AHUSupplyTemperature
        {
            get { return (DoubleComm)this["AHU Supply Temperature"]; }
        }

        public DoubleComm AHUReturnTemperature
        {
            get { return (DoubleComm)this["AHU Return Temperature"]; }
        }

        public DoubleComm AHUCoolingCapacity
        {
            get { return (DoubleComm)this["AHU Cooling Capacity"]; }
        }

        public DoubleComm AHUStaticPressure
        {
            get { return (DoubleComm)this["AHU Static Pressure"]; }
        }

        #endregion 

        public override string State
        {
            set
            {
                // Delete all creator data before state is set.  This prevents items from
                //   showing up twice.
                Supplies.ClearAll();
                Returns.ClearAll();
                // Runs only after both containers are emptied. Reversing the two steps would clear
                // entries that base.State had just loaded.
                base.State = value;
            }
            get
            {
                return base.State;
            }
        }


        #region Construction

        /// <summary>
        /// Runs once per type before the first Crac is built, so m_moveData is prepared before any
        /// instance code runs.
        /// </summary>
        static Crac()
	    {
            initializeMoveData();
	    }
		/// <summary>
		/// Creates a CRAC with its default properties.
		/// </summary>
		public Crac() 
		{
            // Set before any children are added. m_useReturnPosition is set here too, which makes
            // UseReturnPosition default to true.
            SmallIconResource = "cracbtn.png";
            m_useReturnPosition = true;


			// Each child has to be added before its typed property is used. SensorsType and
			// TrigCriteria index this[key], so setting them before their Add calls would find no
			// child.
			Add("Sensor Type", new Welvoro.Comm.Atoms.IntegerComm(0));
			SensorsType = SensorType.TemperatureType;

			Add("Trigger Criteria", new Welvoro.Comm.Atoms.IntegerComm(0));
			TrigCriteria = TriggerCriteria.Avg;


            Add("Return", new BoolComm(true));
            Add("Supply", new BoolComm(false));
			Add("Fan On", new BoolComm(false));
			Add("Coil On", new BoolComm(true));
			Add("Fill Returns", new BoolComm(false));
			Add("Fill Supplies", new BoolComm(false));
			Add("Reversed Flow", new BoolComm(false));
			Add("Ceiling Extension", new BoolComm(false));
			Add("Ceiling Extension Height", new DoubleComm(0.0));
			Add("Flow Directions Locked", new BoolComm(false));
			// Stores the raw integer 3, which the Method property reads back as CracCoolingMethod.
			Add("Cooling Method", new IntegerComm(3));

			// Default vectors: the flow direction points along +Z, the front flow along -Z, and
			// the up flow has components (0, 1, -1). With the front flow at (0, 0, -1),
			// GetHasFrontFlow returns true, because Z is not close to 0.
			NormalVectorComm flowDirection = new NormalVectorComm(0.0, 0.0, 1.0);
			Add("Flow Direction", flowDirection);
			NormalVectorComm frontFlowDirection = new NormalVectorComm(0.0, 0.0, -1.0);
			Add("Front Flow Direction", frontFlowDirection);
			NormalVectorComm upFlowDirection = new NormalVectorComm(0.0, 1.0, -1.0);
			Add("Up Flow Direction", upFlowDirection);

			// initial values

            DoubleComm flow = new DoubleComm();
            // In each of these blocks the Quantity is assigned first and the value is then parsed
            // from a string that carries its unit, such as "4000 cfm" here.
            flow.Quantity = "VolumeFlowRate";
            flow.ValueFromString("4000 cfm");
            Add("Flow Rate", flow);

            DoubleComm autoDistSpacing = new DoubleComm();
            autoDistSpacing.Quantity = "Length";
            autoDistSpacing.ValueFromString("0 in");
            Add("Autodistribute Spacing", autoDistSpacing);

            DoubleComm tempLevel = new DoubleComm(25);
            tempLevel.Quantity = "Temperature";
            tempLevel.ValueFromString("75 F");
            Add("Thermostat Temperature", tempLevel);

            DoubleComm capacity = new DoubleComm();
            capacity.Quantity = "CoolingCapacity";
            capacity.ValueFromString("28 kW");
            Add("Cooling Capacity", capacity);

            DoubleComm supplyFanSP = new DoubleComm();
            supplyFanSP.Quantity = "Pressure";
            supplyFanSP.ValueFromString("2.0 In H2O");
            Add("Supply Fan Static Pressure", supplyFanSP);

            // These two children get no Quantity and are parsed from bare numbers: 65 for the
            // supply fan efficiency and 0.3 for the minimum fan fraction.
            DoubleComm supplyFanEff = new DoubleComm();
            supplyFanEff.ValueFromString("65");
            Add("Supply Fan Efficiency", supplyFanEff);

            DoubleComm minFanFrac = new DoubleComm();
            minFanFrac.ValueFromString("0.3");
            Add("Minimun Fan Fraction", minFanFrac);

            DoubleComm supplyFanTempDiff = new DoubleComm();
            supplyFanTempDiff.Quantity = "RelativeTemperature";
            supplyFanTempDiff.ValueFromString("20 F");
            Add("Temperature Drop", supplyFanTempDiff);

            DoubleComm supplyTemperature = new DoubleComm();
            supplyTemperature.Quantity = "Temperature";
            supplyTemperature.ValueFromString("60 F");
            Add("Supply Temperature", supplyTemperature);

			// Casts the current application to CoolSimApplication and its AppSpec to
			// ApplicationViewSpec. Either cast throws if the running application or spec is of
			// another type.
			CoolSimApplication app = (CoolSimApplication)CurrentContext.CurrentApplication;
			ApplicationViewSpec spec = (ApplicationViewSpec)app.AppSpec;

            // The AHU children are created only when the current package has no child named
            // "Report". This makes the set of keys on a Crac depend on the package at the moment
            // of construction.
            if(((CoolSimPackage)app.CurrentContext.CurrentPackage).GetChildByName("Report") == null)
			{
                DoubleComm ahuFlowRate = new DoubleComm();
                ahuFlowRate.Quantity = "VolumeFlowRate";
                ahuFlowRate.ValueFromString("4000 cfm");
                Add("AHU Flow Rate", ahuFlowRate);

                DoubleComm ahuSupplyTemp = new DoubleComm();
                ahuSupplyTemp.Quantity = "Temperature";
                ahuSupplyTemp.ValueFromString("60 F");
                Add("AHU Supply Temperature", ahuSupplyTemp);

                DoubleComm ahuReturnTemp = new DoubleComm();
                ahuReturnTemp.Quantity = "Temperature";
                ahuReturnTemp.ValueFromString("60 F");
                Add("AHU Return Temperature", ahuReturnTemp);

                DoubleComm ahuCoolingCapacity = new DoubleComm();
                ahuCoolingCapacity.Quantity = "CoolingCapacity";
                ahuCoolingCapacity.ValueFromString("28 kW");
                Add("AHU Cooling Capacity", ahuCoolingCapacity);

                DoubleComm ahuStaticPressure = new DoubleComm();
                ahuStaticPressure.Quantity = "Pressure";
                ahuStaticPressure.ValueFromString("2.0 In H2O");
                Add("AHU Static Pressure", ahuStaticPressure);
			}

			// The containers are registered here, after the scalar children. The State setter and
			// the ContainerNotStoredInDB lines below reach them through accessors, so they must
			// exist by then.
			Add("Returns", new SupplyReturnContainer());
			Add("Supplies", new SupplyReturnContainer());
			Add("Turning Vanes", new TurningVaneContainer());
			Add("Performance Data", new PerformanceData());

			Add("Fan Curve Data", new FanCurveData());

			Add("VFD Data", new VariableFrequencyDriveData());
            Add("VFD Data Item", new VariableFrequencyDriveDataItem());

            Add("Air Flow Specification Method", new IntegerComm(0));
            Add("VFD Set Point", new IntegerComm(0));

			Add("Plug Fans", new PlugFanContainer());
            Add("Connected Guid List", new StringListComm());

            // These flags are set through the typed accessors, so they must come after the
            // matching Add calls above. Reordering them would make each accessor find no child.
            Returns.ContainerNotStoredInDB = false;
            Supplies.ContainerNotStoredInDB = false;
            TurningVanes.ContainerNotStoredInDB = false;
            PlugFans.ContainerNotStoredInDB = false;           

            Performance.ContainerNotStoredInDB = false;
            FanCurveData.ContainerNotStoredInDB = false;
            VariableFrequencyDriveData.ContainerNotStoredInDB = false;

            // Runs after every child comm has been added, including "VFD Data" and "VFD Data
            // Item".
            InitializeVFDEditorData();

			//set Flow Rate based specification as the default.
			AirFlowSpecificationMethod.Value = 0;
		}

		/// <summary>
		/// For backwards compatibility.
		/// </summary>
		/// <returns>Flow as a fixed int.</returns>
		[LaunchableMethod("CRAC")]
		public int GetFlowAsLegacyInt()
		{
			// Returns the underlying integer of the stored FlowType enum value, unchanged.
			return (int)m_flowType;
		}

        /// <summary>
        /// Determines whether CRAC (supply) has front flow.
        /// </summary>
        [LaunchableMethod("CRAC Supply")]
        public virtual bool GetHasFrontFlow(ICommContext context)
        {
            // Only the X and Z components are tested; Y is ignored. For example, (0, 0, -1) gives
            // true because Z is not close to 0, while (0, 1, 0) gives false because both X and Z
            // are close to 0. How close counts as 0 is decided by compareIsClose.
            return !compareIsClose(FrontFlowDirection.X.Value, 0) || !compareIsClose(FrontFlowDirection.Z.Value, 0);
        }

        /// <summary>
        /// Gets the front flow direction as a dimensionless points.
        /// </summary>
        /// <param name="context">The application context.</param>
        /// <returns>The front flow direction.</returns>
        [LaunchableMethod("CRAC Supply")]
        public CBTriple<double> GetFrontFlowDirection(ICommContext context)
        {
            // Copies the three component values into a new CBTriple on each call, so changing the
            // returned triple does not alter FrontFlowDirection.
            return new CBTriple<double>(FrontFlowDirection.X.Value, FrontFlowDirection.Y.Value, FrontFlowDirection.Z.Value);
        }
        #endregion
    }
}
