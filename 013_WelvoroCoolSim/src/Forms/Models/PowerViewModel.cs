/*
 * Colours racks by heat load and keeps a legend in step with the model. Update finds the
 * document's rack-row container and either shows the colouring or turns it off, sending ShowLegend
 * or HideLegend to the view. show converts every active rack's load into the preferred power unit,
 * builds an auto-fitted or custom scale, stores it on the container, fades geometry and redraws.
 * While colouring is on, a 500 ms timer runs recheck, which compares fresh loads with the last
 * legend and then does nothing, recolours changed racks, rebuilds the view or turns it off. Editor
 * commands write custom ranges back to the container in base units.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;

namespace Welvoro.CoolSim.Forms.Models
{
	public class PowerViewModel : ModelBase
	{
		/// <summary>
		/// Null until Update finds a container; every command and timer tick checks it first.
		/// </summary>
		private RackRowContainer m_container;
		/// <summary>
		/// m_shown, m_shownRacks and m_shownScale record what the current legend was built from;
		/// recheck and moved compare against them, and watch(false) clears all three but leaves
		/// m_shownFactor.
		/// </summary>
		private List<double> m_shown;
		private List<Rack> m_shownRacks;
		private PowerScale m_shownScale;
		private double m_shownFactor;
		private Timer m_watch;
		public PowerViewModel(ICommContext context) : base(context) {}
		/// <summary>
		/// Must run before commands do anything, since it sets Context, the documents and
		/// m_container that every other method reads.
		/// </summary>
		public void Update(ICommContext context)
		{
			Context = context;
			GeometryDocument = context.CurrentRootDocument as IGeometryDocument;
			CoolSimDocument = context.CurrentRootDocument as CoolSimDoc;
			m_container = RackRowContainer.InDocument(context.CurrentRootDocument);
			if (m_container == null)
			{
				FireModelPropertyChanged(this, CreateCommandEventArgs("HideLegend",
					new Dictionary<string, object>()));
				return;
			}
			// The flag is cleared before turnOff so that a later Update or timer tick does not
			// switch the empty colouring back on.
			if (m_container.HeatBasedViewRackColorON && m_container.ActiveRacks().Count == 0)
			{
				m_container.HeatBasedViewRackColorON = false;
				turnOff();
				DaylightMessageBox.Show("Power View colors racks by their heat load, and this model "+
					"has no racks yet.","Power View",MessageBoxButtons.OK,MessageBoxIcon.Information);
				return;
			}
			if (m_container.HeatBasedViewRackColorON)
				show();
			else
				turnOff();
		}
		/// <summary>
		/// Commands arriving before a container exists, and unknown command names, are ignored.
		/// </summary>
		public override void HandleCommandEvent(IView sender, CommandEventArgs args)
		{
			if (m_container == null)
				return;
			switch (args.CommandName)
			{
				case "EditRange":
					openEditor();
					break;
				case "ApplyRange":
					applyRange(args.Data);
					break;
				case "TurnOff":
					m_container.HeatBasedViewRackColorON = false;
					turnOff();
					break;
			}
		}
		private string unit { get { return CoolSimApplication.GetPreferredUnitsForQuantity("Power",Context); } }
		/// <summary>
		/// Display value of one base power unit; base loads are multiplied by it and display inputs
		/// divided by it. If the preferred unit is a thousand base units, the factor is 0.001 and a
		/// rack load of 4500 shows as 4.5.
		/// </summary>
		private double wattsToUnit
		{
			get
			{
				return UnitsManager.Instance.ConvertDouble(1,"Power",
					UnitsManager.Instance.GetQuantityBaseUnits("Power"),unit);
			}
		}
		private List<double> loads(double factor)
		{
			return loads(m_container.ActiveRacks(),factor);
		}
		private static List<double> loads(List<Rack> racks,double factor)
		{
			var result = new List<double>();
			foreach (var rack in racks)
				result.Add(RackRowContainer.HeatLoadOf(rack)*factor);
			return result;
		}
		/// <summary>
		/// Auto mode fits 8 bands to the current loads; custom mode scales the stored base-unit
		/// bounds into display units with the same factor as the loads.
		/// </summary>
		private PowerScale scale(List<double> loads,double factor)
		{
			if (m_container.IsColorModeAuto)
				return PowerScale.Fit(loads,8);
			return PowerScale.Custom(m_container.CustomMinHeatLoad*factor,
				m_container.CustomMaxHeatLoad*factor,m_container.ColorStepCount);
		}
		private void show()
		{
			var factor = wattsToUnit;
			var racks = m_container.ActiveRacks();
			var list = loads(racks,factor);
			var range = scale(list,factor);
			m_container.SetPowerViewScale(range,factor);
			m_shownFactor = factor;
			// The fade runs through quietly, and the geometry it returns is refreshed by redraw
			// along with every row.
			var faded = quietly(() => m_container.Fade(GeometryDocument,Context));
			redraw(faded);
			showLegend(range,racks,list);
			watch(true);
		}
		/// <summary>
		/// Stores the snapshot that later ticks compare against; Tally gives per-band counts plus
		/// counts of loads with no band, below the range and above it.
		/// </summary>
		private void showLegend(PowerScale range,List<Rack> racks,List<double> list)
		{
			m_shownRacks = racks;
			m_shown = list;
			m_shownScale = range;
			int none, below, above;
			var tally = range.Tally(list,out none,out below,out above);
			FireModelPropertyChanged(this,CreateCommandEventArgs("ShowLegend",
				new Dictionary<string,object>{{"Scale",range},{"Unit",unit},
					{"Counts",tally},{"None",none},{"Below",below},{"Above",above}}));
		}
		private void turnOff()
		{
			watch(false);
			var unfaded = quietly(() => m_container.Unfade(GeometryDocument,Context,true));
			// Passing a null scale with factor 1 clears the stored colouring before the rows are
			// redrawn.
			m_container.SetPowerViewScale(null,1);
			redraw(unfaded);
			FireModelPropertyChanged(this,CreateCommandEventArgs("HideLegend",
				new Dictionary<string,object>()));
		}
		private void watch(bool on)
		{
			if (!on)
			{
				m_watch?.Dispose();
				m_watch = null;
				m_shown = null;
				m_shownRacks = null;
				m_shownScale = null;
				return;
			}
			// Reuses an existing timer, so repeated show calls never stack Tick handlers.
			if (m_watch == null)
			{
				m_watch = new Timer { Interval = 500 };
				m_watch.Tick += (a,b) => recheck();
				m_watch.Start();
			}
		}
		private void recheck()
		{
			// Stops watching when the container is gone, colouring is off, or the current document
			// no longer holds this container.
			if (m_container == null || !m_container.HeatBasedViewRackColorON ||
				RackRowContainer.InDocument(Context?.CurrentRootDocument) != m_container)
			{
				watch(false);
				return;
			}
			var factor = wattsToUnit;
			var racks = m_container.ActiveRacks();
			var list = loads(racks,factor);
			// Exact element-by-element match with the last shown loads, so a tick with nothing
			// changed does no work.
			if (m_shown != null && list.SequenceEqual(m_shown))
				return;
			if (list.Count == 0)
			{
				m_container.HeatBasedViewRackColorON = false;
				turnOff();
				return;
			}
			var range = scale(list,factor);
			// When the scale and unit factor are unchanged, band colours keep their meaning, so
			// only changed racks are refreshed; otherwise show rebuilds everything.
			if (range.SameAs(m_shownScale) && factor == m_shownFactor)
			{
				recolor(moved(racks,list));
				showLegend(range,racks,list);
				return;
			}
			show();
		}
		/// <summary>
		/// Any difference in rack count or order returns all racks. With the same racks A, B, C,
		/// shown loads 1, 5, 3 and new loads 1, 2, 3, only B is returned.
		/// </summary>
		private List<Rack> moved(List<Rack> racks,List<double> list)
		{
			if (m_shownRacks == null || m_shownRacks.Count != racks.Count ||
				racks.Where((rack,i) => rack != m_shownRacks[i]).Any())
				return racks;
			return racks.Where((rack,i) => list[i] != m_shown[i]).ToList();
		}
		private void recolor(List<Rack> racks)
		{
			try
			{
				FireStartLongOperationEvent(Context);
				foreach (var rack in racks)
				{
					var geometry = (GeometryComm)rack;
					geometry.InvalidateLocalChildGeometry(Context);
					geometry.RefreshObject(Context);
				}
			}
			finally { FireEndLongOperationEvent(Context); }
		}
		/// <summary>
		/// Runs the change through CoolSimPackage.Quietly when the current package is one, and
		/// calls it directly otherwise.
		/// </summary>
		private List<IGeometryComm> quietly(Func<List<IGeometryComm>> change)
		{
			var package = Context.CurrentPackage as CoolSimPackage;
			if (package == null)
				return change();
			return package.Quietly(change);
		}
		/// <summary>
		/// Invalidates every row and each of its racks before refreshing the row, then refreshes
		/// the extra items; the finally block ends the long operation even if a refresh throws.
		/// </summary>
		private void redraw(List<IGeometryComm> items)
		{
			try
			{
				FireStartLongOperationEvent(Context);
				foreach (ICommBase item in m_container)
				{
					var row = item as RackRow;
					if (row != null)
					{
						row.InvalidateLocalChildGeometry(Context);
						foreach (var rack in row.Racks.OfType<Rack>())
							rack.InvalidateLocalChildGeometry(Context);
						row.RefreshObject(Context);
					}
				}
				foreach (var item in items)
					item.RefreshObject(Context);
			}
			finally { FireEndLongOperationEvent(Context); }
		}
		/// <summary>
		/// Creates a new editor view and wires a controller to this model, then sends the current
		/// scale, an 8-band fitted scale and the loads, all in display units.
		/// </summary>
		private void openEditor()
		{
			var factor = wattsToUnit;
			var list = loads(factor);
			var view = new PowerViewEditorView(Context);
			new Controller(this,view).AttachEvents();
			FireModelPropertyChanged(this,CreateCommandEventArgs(
				"UpdateAndShowDialog",new Dictionary<string, object>
				{
					{"Unit",unit},
					{"Fit",m_container.IsColorModeAuto},
					{"Scale",scale(list,factor)},
					{"Fitted",PowerScale.Fit(list,8)},
					{"Loads",list}
				}));
		}
		/// <summary>
		/// Returns without changes if any entry is missing or of the wrong type, or if
		/// PowerScale.Problem rejects the range. Bounds arrive in display units and are divided by
		/// the factor, so 2 with a factor of 0.001 stores 2000. Choosing fit keeps the stored
		/// custom values.
		/// </summary>
		private void applyRange(Dictionary<string, object> data)
		{
			object value;
			bool fit;
			if (!(data.TryGetValue("Fit",out value) && value is bool))
				return;
			fit = (bool)value;
			if (!fit)
			{
				object min;
				object max;
				object bands;
				if (!(data.TryGetValue("Min",out min) && min is double))
					return;
				if (!(data.TryGetValue("Max",out max) && max is double))
					return;
				if (!(data.TryGetValue("Bands",out bands) && bands is int))
					return;
				if (PowerScale.Problem((double)min,(double)max,(int)bands) != null)
					return;
				var factor = wattsToUnit;
				m_container.CustomMinHeatLoad = (double)min/factor;
				m_container.CustomMaxHeatLoad = (double)max/factor;
				m_container.ColorStepCount = (int)bands;
			}
			m_container.IsColorModeAuto = fit;
			if (m_container.HeatBasedViewRackColorON)
				show();
		}
	}
}
