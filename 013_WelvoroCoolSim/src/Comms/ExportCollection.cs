/*
 * The root object for XML export: a single list of AutoCoolComm items, where each item's XML
 * element name follows its runtime type. For example, an AutoCoolRoom is written as a "Room"
 * element and an AutoCoolPDU as a "PDU" element.
 */
namespace Welvoro.CoolSim.Comms
{
    using System.Collections.Generic;
    using System.Xml.Serialization;

    public class ExportCollection
    {
        //Type : BaseComm
        [XmlElement(ElementName = "BaseComm", Type = typeof(AutoCoolComm)),
        XmlElement(ElementName = "Component", Type = typeof(AutoCoolComponent)),
        XmlElement(ElementName = "CRAC", Type = typeof(AutoCoolCRAC)),
        XmlElement(ElementName = "RackRow", Type = typeof(AutoCoolRackRow)),
        XmlElement(ElementName = "StringValueBase", Type = typeof(AutoCoolStringComm)),
        XmlElement(ElementName = "Room", Type = typeof(AutoCoolRoom)),
        XmlElement(ElementName = "RectangularBlock", Type = typeof(AutoCoolRectangularBlock)),
        XmlElement(ElementName = "PDU", Type = typeof(AutoCoolPDU)),
        XmlElement(ElementName = "TileRow", Type = typeof(AutoCoolTileRow)),

        XmlElement(ElementName = "Rack", Type = typeof(CoolSimForAutoCADRack)),
        ]
        public List<AutoCoolComm> BaseCommCollection;

        /// <summary>
        /// The list starts empty rather than null, so items can be added before serialization.
        /// </summary>
        public ExportCollection()
        {
            BaseCommCollection = new List<AutoCoolComm>();
        }
    }
}
