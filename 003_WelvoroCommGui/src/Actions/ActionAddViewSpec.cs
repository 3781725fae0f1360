/*
 * Adds a child view spec of a chosen type under the view spec found at ViewSpecPath, seeding its
 * values from the data object found at DataPath. run takes the type from the command data's
 * "WantType" entry, otherwise from the WantType property, otherwise a menu item type when the
 * target is a tree view spec. It then calls addViewSpec.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using System.ComponentModel;
    using Atoms;
    using Base;
    using Commands;
    using Containers;
    using Context;
    using Gui.Interfaces;
    using ViewSpecs;


    public class ActionAddViewSpec : ActionGuiCommand
    {
        private string m_objectType;

        [StateProperty(FieldTypes.Text)]
        [Category("ActionAddViewSpec")]
        [Description("")]
        public virtual string WantType
        {
            get { return m_objectType; }
            set { m_objectType = value; }
        }

        /// <summary>
        /// Creates the spec from its type name through the factory and attaches it to the parent
        /// before copying any values. Only atoms whose name already yields a non-null value on the
        /// new spec are copied; other names are skipped.
        /// </summary>
        protected virtual IViewSpec addViewSpec(IViewSpec parentSpec, IContainerComm data, string type, ICommContext context)
        {
            var newviewspec = (IViewSpec)CommFactory.GetComm(type);
            parentSpec.Add(newviewspec);
            if (data != null)
            {
                foreach (var atom in data.GetCommChildren<IAtomComm>())
                {
                    if (newviewspec.GetPropertyOrAtomValue(atom.Name) != null)
                    {
                        newviewspec.SetPropertyOrAtomValue(atom.Name, atom.RawValue);
                    }
                }
            }

            return newviewspec;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var parent = PathComm.FindObject(DataPath, args.Context);
            var viewspec = PathComm.FindObject(ViewSpecPath, args.Context);
            if (viewspec is IViewSpec)
            {
                string typetouse = WantType;
                // Command data overrides the property: with WantType "A" and a data entry WantType
                // "B", a "B" is created. The entry must be a string or the cast throws.
                if (args.Data != null && args.Data.ContainsKey("WantType"))
                {
                    typetouse = (string)args.Data["WantType"];
                }

                if (string.IsNullOrEmpty(typetouse) && viewspec is TreeViewSpec)
                {
                    typetouse = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec";
                }

                // A DataPath result that is not a container is treated as no data, so the new spec
                // keeps its defaults.
                if (parent != null && parent is IContainerComm)
                {
                    addViewSpec(viewspec as IViewSpec, parent as IContainerComm, typetouse, args.Context);
                }
                else
                {
                    addViewSpec(viewspec as IViewSpec, null, typetouse, args.Context);
                }
            }
        }
    }
}
