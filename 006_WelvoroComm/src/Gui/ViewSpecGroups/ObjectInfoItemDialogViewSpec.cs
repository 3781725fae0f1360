/*
 * A standard form view spec that adds an AssemblyName text property, initially empty, tagged as
 * state and grouped under its own category.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.ViewSpecGroups
{
    public class ObjectInfoItemDialogViewSpec : StandardFormViewSpec
    {
        private string m_assemblyName = string.Empty;

        [Category("ObjectInfoItemDialogViewSpec")]
        [Description("...")]
        [StateProperty(FieldTypes.Text)]
        public virtual string AssemblyName
        {
            get { return this.m_assemblyName; }
            set { this.m_assemblyName = value; }
        }
    }
}
