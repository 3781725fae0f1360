/*
 * Lets an item measure itself, test a target point against a center point, and draw itself at x, y
 * with a caller-given pen, brushes and font.
 */
using System.Drawing;

#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	public interface IDrawable
	{
		SizeF GetSize(Graphics gr, Font font);
		bool IsAtPoint(Graphics gr, Font font, PointF center_pt, PointF target_pt);
		void Draw(float x, float y, Graphics gr, Pen pen, Brush bg_brush, Brush text_brush, Font font);
	}
}
