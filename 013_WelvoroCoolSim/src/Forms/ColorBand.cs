namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    /// <summary>
    /// The Power View: racks coloured by heat load and the legend of its colour band. Update shows
    /// or hides it as the rack row container's heat-based colouring is on or off.
    /// </summary>
    public class ColorBand
    {
        public PowerViewModel Model { set; get; }
        public PowerViewView View { set; get; }

        public ColorBand(ICommContext context)
        {
            this.Model = new PowerViewModel(context);
            this.View = new PowerViewView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Update(ICommContext context)
        {
            this.View.Update(context);
            this.Model.Update(context);
        }
    }
}
