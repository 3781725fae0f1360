using System.Collections.Generic;
using System.Drawing;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;

using Welvoro.CoolSim.Forms.Models;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>Holds the rack rows and the settings of the Power View that tints the racks.</summary>
    //============================================================================================//
    public class RackRowContainer : GeometryContainer
    {
        /// <summary>
        /// Starts in automatic color mode; the flag is read and written only through
        /// IsColorModeAuto.
        /// </summary>
        private bool m_colorMode = true;
        /// <summary>
        /// Default of five color steps; ColorStepCount sets it without any range check.
        /// </summary>
        private int m_colorStepCount = 5;
        /// <summary>
        /// Keyed by item GUID, so the same item seen again reuses its remembered fade instead of
        /// fading an already faded alpha.
        /// </summary>
        private readonly Dictionary<string, PowerViewFade> m_fades = new Dictionary<string, PowerViewFade>();
        //
        // Multiplier from a rack's heat load to the value shown on the scale.
        private double m_wattsToUnit = 1;
        /// <summary>
        /// Null until SetPowerViewScale is called; while null, racks get no tint and ColorsRacks is
        /// false.
        /// </summary>
        private PowerScale m_scale;

        /// <summary>Ist die Leistungsansicht aktiviert?</summary>
        ///
        ///<value>Wahr wenn aktiviert, sonst falsch.</value>
        //------------------------------------------------------------------------------------//
        public bool HeatBasedViewRackColorON { get; set; }

        /// <summary>Automatischer oder manueller Farbmodus.</summary>
        ///
        ///<value>Wahr für Automatisch, Falsch für Manuell.</value>
        //------------------------------------------------------------------------------------//
        public bool IsColorModeAuto {
            get {
                return m_colorMode;
            }
            set {
                m_colorMode = value;
            }
        }

        /// <summary>Untere Heizlast für die Farbkarte in Watt.</summary>
        ///
        ///<value>Benutzerdefinierte Heizlast als Minimum für die Farbkarte.</value>
        //------------------------------------------------------------------------------------//
        public double CustomMinHeatLoad { get; set; }

        /// <summary>Obere Heizlast für die Farbkarte in Watt.</summary>
        ///
        ///<value>Benutzerdefinierte Heizlast als Maximum für die Farbkarte.</value>
        //------------------------------------------------------------------------------------//
        public double CustomMaxHeatLoad { get; set; }

        /// <summary>Wie viele Farbstufen die Farbkarte hat.</summary>
        ///
        ///<value>Die Anzahl der Farbstufen.</value>
        //------------------------------------------------------------------------------------//
        public int ColorStepCount {
            get {
                return m_colorStepCount;
            }
            set {
                m_colorStepCount = value;
            }
        }

        /// <summary>Are the racks currently being tinted by the power view?</summary>
        public bool ColorsRacks => HeatBasedViewRackColorON && m_scale != null;

        /// <summary>Tell the container which scale is on the screen, and the multiplier
        /// that turns a rack's heat load into the value shown on the scale.</summary>
        public void SetPowerViewScale(PowerScale scale, double wattsToUnit) {
            m_scale = scale;
            m_wattsToUnit = wattsToUnit;
        }

        /// <summary>The color a rack gets in the Power View, found from its heat load.</summary>
        public Color PowerViewColorOf(Rack rack) {
            // Heat load is scaled before banding, so the bands are read in the scale's unit: 2000
            // W with a multiplier of 0.001 gives 2 on the scale.
            double value = HeatLoadOf(rack) * m_wattsToUnit;
            // The negated comparison also catches NaN, so zero, negative and NaN loads all show as
            // no heat, as does a missing or bandless scale.
            if (m_scale == null || m_scale.Bands == 0 || !(value > 0)) {
                return PowerScale.NoHeat;
            }
            return m_scale.ColorOf(m_scale.BandOf(value));
        }

        /// <summary>The magnitude of a rack's own heat load.</summary>
        public static double HeatLoadOf(Rack rack)
        {
            // A rack with no servers, or one set to use its total, reports its own heat load
            // rather than a sum.
            if (rack.Servers.Count == 0 || rack.UseTotalHeatLoad.Value) {
                return rack.HeatLoad.Value;
            }

            double total = 0;
            foreach (ServerBase item in rack.Servers) {
                // Only items that are Server objects and also have the type text "Server" count
                // toward the sum; other server kinds add nothing.
                Server server = item as Server;
                if (server != null && item.Type == "Server") {
                    total += server.HeatLoad.Value;
                }
            }
            // Zero if none of the rack's items qualify, even when the rack has a heat load of its
            // own.
            return total;
        }

        /// <summary>Every live, visible rack in every live row.</summary>
        public List<Rack> ActiveRacks()
        {
            List<Rack> racks = new List<Rack>();
            // Children that are not rack rows are skipped, and an inactive row hides all its
            // racks, whatever their own flags.
            foreach (ICommBase child in this) {
                RackRow row = child as RackRow;
                if (row == null || !row.IsGeometryActive) {
                    continue;
                }
                foreach (ICommBase rackChild in row.Racks) {
                    Rack rack = rackChild as Rack;
                    if (rack != null && rack.IsGeometryActive) {
                        racks.Add(rack);
                    }
                }
            }
            return racks;
        }

        //========================================================================================//
        // Locating the container.
        //----------------------------------------------------------------------------------------//
        /// <summary>The container the item sits in (null if it is in none).</summary>
        public static RackRowContainer Of(ICommBase item)
        {
            // Starts from the parent, so passing a container itself finds an enclosing container,
            // not the same one.
            for (ICommBase parent = item == null ? null : item.Parent; parent != null; parent = parent.Parent) {
                RackRowContainer container = parent as RackRowContainer;
                if (container != null) {
                    return container;
                }
            }
            return null;
        }

        /// <summary>The container under a document (null if it does not have one).</summary>
        public static RackRowContainer InDocument(ICommBase document)
        {
            // Searches by type name; when several match, only the first found is used.
            List<ICommBase> found = (document as IContainerComm)?.GetCommChildrenByType("RackRowContainer", true);
            return found != null && found.Count > 0 ? found[0] as RackRowContainer : null;
        }

        /// <summary>Is the Power View on anywhere in the document?</summary>
        public static bool IsPowerViewOn(ICommContext context)
        {
            // False when the context, the document or the container is missing.
            return InDocument(context?.CurrentRootDocument)?.HeatBasedViewRackColorON ?? false;
        }

        /// <summary>Every item the Power View fades: all but the rack rows and the
        /// ducts, with tile rows giving their tiles.</summary>
        public static List<IGeometryComm> Faded(IGeometryDocument document, ICommContext context)
        {
            List<IGeometryComm> items = new List<IGeometryComm>();
            IGeometryComm root = document?.GetGeometricRoot(context);
            if (root == null) {
                return items;
            }

            foreach (IGeometryComm item in root.GetAllGeometryChildren(context)) {
                // Rack rows stay at full color so their tint shows; ducts are left untouched.
                if (item.Type == "RackRow" || item is NewDuct) {
                    continue;
                }
                if (item is TileRow) {
                    // A tile row is replaced by its children, so the tiles themselves get faded.
                    items.AddRange(item.GetAllGeometryChildren(context));
                } else {
                    items.Add(item);
                }
            }
            return items;
        }

        /// <summary>Fades every item that is not a rack, remembering its own
        /// transparency, and returns the items it repainted.</summary>
        public List<IGeometryComm> Fade(IGeometryDocument document, ICommContext context)
        {
            List<IGeometryComm> repainted = new List<IGeometryComm>();
            foreach (IGeometryComm item in Faded(document, context)) {
                // Current alpha values, compared against the ones remembered when the item was
                // last faded.
                double faded = item.Color.A.Value;
                double faint = item.LineColor.A.Value;

                PowerViewFade fade;
                // An item whose alpha changed since it was faded, for example repainted by the
                // user, is faded again from its new values.
                if (m_fades.TryGetValue(item.GUID, out fade) && fade.ChangedSince(faded, faint)) {
                    fade = PowerViewFade.Of(faded, faint);
                    m_fades[item.GUID] = fade;
                    item.Color.A.Value = fade.FadedColor;
                    item.LineColor.A.Value = fade.FadedLine;
                    repainted.Add(item);
                } else if (fade == null) {
                    fade = PowerViewFade.Of(faded, faint);
                    m_fades[item.GUID] = fade;
                    item.Color.A.Value = fade.FadedColor;
                    item.LineColor.A.Value = fade.FadedLine;
                    repainted.Add(item);
                }
            }
            return repainted;
        }

        /// <summary>Turns the faded items back to their own transparency and
        /// returns the items whose colors changed.</summary>
        public List<IGeometryComm> Unfade(IGeometryDocument document, ICommContext context, bool forget)
        {
            List<IGeometryComm> repainted = new List<IGeometryComm>();
            foreach (IGeometryComm item in Faded(document, context)) {
                PowerViewFade fade;
                // Items never faded by this container keep whatever alpha they have.
                if (!m_fades.TryGetValue(item.GUID, out fade)) {
                    continue;
                }
                double color = fade.RestoredColor(item.Color.A.Value);
                double line = fade.RestoredLine(item.LineColor.A.Value);
                // Only items whose alpha actually moves are reported, so callers redraw no more
                // than needed.
                if (color != item.Color.A.Value || line != item.LineColor.A.Value) {
                    item.Color.A.Value = color;
                    item.LineColor.A.Value = line;
                    repainted.Add(item);
                }
            }
            // Without forgetting, the remembered fades stay, so a later Fade reuses them for
            // unchanged items.
            if (forget) {
                // Also clears from map of Fades
                m_fades.Clear();
            }
            return repainted;
        }

        /// <summary>Redoes the faded colors on items a document build has just
        /// painted over.</summary>
        public void Refade(List<IGeometryComm> items)
        {
            // Only items with a remembered fade are touched; the new alpha from the build is not
            // remembered.
            foreach (IGeometryComm item in items) {
                PowerViewFade fade;
                if (m_fades.TryGetValue(item.GUID, out fade)) {
                    item.Color.A.Value = fade.FadedColor;
                    item.LineColor.A.Value = fade.FadedLine;
                }
            }
        }

        public override System.Type GetGroupType()
        {
            return typeof(RackRow);
        }
    }
}
