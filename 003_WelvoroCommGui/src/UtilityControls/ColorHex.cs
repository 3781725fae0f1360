/*
 * Converts between Color values and hex text. Format writes #RRGGBB, adding an AA suffix only for
 * non-opaque colours. TryParse reads that form back, so a formatted colour parses to the same
 * channels when 255 is passed as alpha.
 */
using System;
using System.Drawing;
using System.Globalization;

namespace Welvoro.Comm.Gui.UtilityControls {
	public static class ColorHex {
		public static string Format(Color color) {
			string text = string.Format("#{0:X2}{1:X2}{2:X2}", color.R, color.G, color.B);
			if (color.A != 255) {
				return text + color.A.ToString("X2", CultureInfo.InvariantCulture);
			}
			return text;
		}

		public static bool TryParse(string text, byte alpha, out Color color) {
			color = Color.Empty;
			if (text == null) {
				return false;
			}
			string digits = text.Trim();
			if (digits.StartsWith("#", StringComparison.Ordinal)) {
				digits = digits.Substring(1);
			}
			// Shorthand doubles each digit, so "abc" becomes "aabbcc" before the length check.
			if (digits.Length == 3) {
				digits = new string(new char[6] { digits[0], digits[0], digits[1], digits[1], digits[2], digits[2] });
			}
			if ((digits.Length != 6 && digits.Length != 8) || !uint.TryParse(digits, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out var result)) {
				return false;
			}
			if (digits.Length == 6) {
				color = Color.FromArgb(alpha, (int)(result >> 16) & 0xFF, (int)(result >> 8) & 0xFF, (int)result & 0xFF);
			} else {
				// Eight digits are read as RRGGBBAA, so 0x11223380 gives A 0x80, R 0x11, G 0x22
				// and B 0x33.
				color = Color.FromArgb((int)result & 0xFF, (int)(result >> 24) & 0xFF, (int)(result >> 16) & 0xFF, (int)(result >> 8) & 0xFF);
			}
			return true;
		}
	}
}
