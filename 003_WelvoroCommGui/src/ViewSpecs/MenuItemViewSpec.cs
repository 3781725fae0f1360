/*
 * A menu item node that sets its control type to MenuItem and carries state for an image flag,
 * shortcut text and two context predicates.
 */
using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;

using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs {
    public class MenuItemViewSpec : NodeViewSpec {
        public MenuItemViewSpec(): base() {
            m_type = Welvoro.Comm.Gui.Interfaces.ControlTypes.MenuItem;
        }

        /// <summary>
        /// Declared as a state property of boolean type.
        /// </summary>
        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean), System.ComponentModel.Category("ButtonViewSpec"), System.ComponentModel.Description("Does this menu item have an image?")]
        public virtual bool HasImage{
            get{
                return m_hasImage;
            }
            set{
                m_hasImage = value;
            }
        }

        public virtual string ShortcutText{
            get;
            set;
        }

        /// <summary>
        /// Context predicates stored as plain auto-properties; they stay null until assigned, and
        /// nothing here calls them.
        /// </summary>
        public virtual Func<ICommContext, bool> AvailableWhen{
            get;
            set;
        }

        public virtual Func<ICommContext, bool> CheckedWhen{
            get;
            set;
        }

        private bool m_hasImage;
    }
}
