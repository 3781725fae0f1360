/*
 * Declares two internal contracts: one returns a draw object, and the other writes state to an
 * XmlWriter and runs a step after reading in.
 */
using System.Xml;

namespace Welvoro.CoolSim.Forms.CanvasCtrl.Utils
{
    internal interface IObjectEditInstance
    {
        IDrawObject GetDrawObject();
    }

    internal interface ISerialize
    {
        void GetObjectData(XmlWriter wr);

        void AfterSerializedIn();
    }
}
