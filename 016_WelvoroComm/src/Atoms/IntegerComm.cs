/*
 * Stores a whole-number atom and converts it to and from text with the number format from
 * Config.Instance. Empty text is handled by sentinels: an empty default is kept as int.MaxValue
 * and printed back as "", empty raw text becomes RangeMax, and a raw int.MaxValue prints as
 * RangeMax.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Atoms {
	public class IntegerComm : AtomComm<int> {
			#region Methods and Functions
		public IntegerComm() {
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.IntegerType;
			// The range starts as the full int range, so RangeMax, which empty raw text maps to,
			// is int.MaxValue unless narrowed.
			RangeMin = int.MinValue;
			RangeMax = int.MaxValue;
		}

		public IntegerComm(int val) {
			RangeMin = int.MinValue;
			RangeMax = int.MaxValue;
			Value = val;
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.IntegerType;
		}
		#endregion

		#region Overridden Methods
		public override void ValueFromString(string str) {
			System.Globalization.NumberFormatInfo currentNumberFormat = Config.Instance.NumberProvider;
			// Int32.Parse allows surrounding spaces and a sign but throws on empty text, letters
			// or values beyond the int range, such as "3000000000".
			this.Value = System.Int32.Parse(str,  currentNumberFormat);
		}

		public override string ValueAsString() {
			return string.Format(
					Config.Instance.NumberProvider
					, "{0:0}", m_value);
		}

		public override void DefaultFromString(string str) {
			if (str.Length == 0) {
				// int.MaxValue marks "no default"; DefaultAsString turns it back into "", so an
				// empty default round-trips.
				m_default = System.Int32.MaxValue;
			}
			else {
				System.Globalization.NumberFormatInfo currentNumberFormat = Config.Instance.NumberProvider;
				m_default = System.Int32.Parse(str, currentNumberFormat);
			}
		}

		public override string DefaultAsString() {
			if (m_default == System.Int32.MaxValue)
				return "";
			else
				return string.Format(
					Config.Instance.NumberProvider
					, "{0:0}", m_default);
		}

		public override int RawFromString(string value) {
			if (value.Length == 0) {
				return RangeMax;
			}
			System.Globalization.NumberFormatInfo currentNumberFormat = Config.Instance.NumberProvider;

			return System.Int32.Parse(value, currentNumberFormat);
		}

		public override string StringFromRaw(int value) {
			// With the full range an int.MaxValue prints unchanged; with RangeMax narrowed to 100
			// it would print "100".
			if (value == int.MaxValue) value = RangeMax;
			

			return string.Format(
					Config.Instance.NumberProvider
, "{0:0}", value);
		}
		#endregion
		#region Properties
		[Category("IntegerComm")]
		[Description("The type of the object.")]
		public override Welvoro.Comm.Base.FieldTypes FieldType {
			get {
				return FieldTypes.Integer;
			}
		}
		#endregion
	}
}
