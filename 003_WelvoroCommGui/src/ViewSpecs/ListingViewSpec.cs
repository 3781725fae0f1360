/*
 * Vertical layout view spec that adds two state properties, ListingType and ListingMode, grouped
 * under "Command Listing". Its InitializeSpec, Rebuild and HandleCommandEvent overrides only call
 * the base versions.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ListingViewSpec : VerticalLayoutViewSpec
    {
        /// <summary>
        /// Backing field for ListingType, read and written only through that property.
        /// </summary>
        ListingViewSpecType m_listingType;

        ListingViewSpecMode m_listingMode;

        [Category("Command Listing")]
        [Description(".")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public ListingViewSpecType ListingType
        {
            get { return m_listingType; }
            set { m_listingType = value; }
        }
        
        [Category("Command Listing")]
        [Description(".")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public ListingViewSpecMode ListingMode
        {
            get { return m_listingMode; }
            set { m_listingMode = value; }
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            base.InitializeSpec(context, recurse);
        }

        public override void Rebuild(ICommContext context, bool recurse)
        {
            base.Rebuild(context, recurse);
        }

        
        /// <summary>
        /// The override has an empty body, so the base class's buildSpec step does nothing for this
        /// type. Children are not added here when the spec is built.
        /// </summary>
        protected override void buildSpec(ICommContext context)
        {
           
        }
      
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Command events take the VerticalLayoutViewSpec path unchanged.
            base.HandleCommandEvent(sender, args);
        }

    }

}
