/*
 * Abstract picture base that adds a GetImage method to GraphicObject.
 */
using System;
using System.Drawing;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public abstract class ImageGraphic : GraphicObject
    {
        public abstract Image GetImage();

        protected ImageGraphic() { }
    }
}
