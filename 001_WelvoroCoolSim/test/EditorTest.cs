using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The CRAC editor as the program opens it on an object (CoolSimGraphicsComm.OpenEditor):
    /// its spec built by the CracEditor rule, its values checked by CracEditorValidate and
    /// written back by CracEditorApply.
    /// </summary>
    [TestClass]
    public class EditorTest
    {
        Crac m_crac;
        EditorViewSpec m_editor;
        FloatViewSpec m_flow;

        [TestInitialize]
        public void OpenCracEditor()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            m_crac = Add<Crac>(doc, CracId, 3, 3);
            App.GetCommChildren<CoolSimGraphicsComm>(true).Single().OpenEditor(doc, m_crac, Context);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            m_editor = editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.Label == m_crac.Name && e.GetGuiAid().GetOriginalObject(Context) == m_crac);
            m_flow = m_editor.GetCommChildren<FloatViewSpec>(true).Single(v => v.Name == "Flow Rate");
        }

        [TestCleanup]
        public void CloseEditor()
        {
            m_editor?.CloseOut(Context);
        }

        /// <summary>A value typed into the flow field (in its units, cfm): the field reports the change.</summary>
        void Type(string value)
        {
            ((IValue)m_flow.ControlProxy).StringValue = value;
            m_flow.FireValueChanged(true);
        }

        [TestMethod]
        public void ValidateRefusesANegativeCracFlow()
        {
            Type("-5");
            Assert.AreEqual(0.0, ((Crac)m_editor.GetGuiAid().GetFrontCopy(Context)).FlowRate.Value);
            Assert.AreEqual(0.0, m_crac.FlowRate.Value);
        }

        [TestMethod]
        public void ApplyWritesAnAcceptedFlowBackToTheCrac()
        {
            Type("2500");
            Assert.AreEqual(2500, m_crac.FlowRate.GetValueInUnits("cfm"), 1e-6);
        }
    }
}
