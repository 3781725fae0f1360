/*
 * A text atom whose raw, stored and display forms are the same string, so every conversion passes
 * the value through unchanged. It is the base for text-based atoms such as FileComm, whose
 * constructors run after these and then replace AtomType. MaxLength and RegularExpression are only
 * held here as state properties.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using System.ComponentModel;

namespace Welvoro.Comm.Atoms {
	public class StringComm : AtomComm<string> {
		protected int m_maxLength;
		protected string m_regularExpression;

		[StateProperty(FieldTypes.Integer)]
		[Category("StringComm")]
		[Description("The storage length of the string.")]
		public virtual int MaxLength {
			get { return m_maxLength; }
			set { m_maxLength = value; }
		}
	/// <summary>
	/// Description: Regular expression string of the object.
	/// </summary>
		[StateProperty(FieldTypes.Text)]
		[Category("StringComm")]
		[Description("The valid regular expression.")]
		public virtual string RegularExpression {
			get { return m_regularExpression; }
			set { m_regularExpression = value; }
		}

		[Category("StringComm")]
		[Description("The type of the object.")]
		public override Welvoro.Comm.Base.FieldTypes FieldType {
			get {
				return FieldTypes.Text;
			}
		}

		public StringComm() {
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
			m_maxLength = 0;
		}

		public StringComm(string val) {
			Value = val; 
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
			m_maxLength = 0;
		}

		[LaunchableMethod("AtomComm")]
		public override string RawFromString(string value) {
			// No parsing or trimming happens: "" stays "" and null stays null, unlike IntegerComm,
			// which maps empty text to a number.
			return value;
		}

		[LaunchableMethod("AtomComm")]
		public override string StringFromRaw(string value) {
			return value;
		}

		[LaunchableMethod("AtomComm")]
		public override string ValueAsString() {
			return Value;
		}

		[LaunchableMethod("AtomComm")]
		public override void ValueFromString(string str) {
			Value = str;
		}

		[LaunchableMethod("AtomComm")]
		public override void DefaultFromString(string str) {
			// The default is kept exactly as given, with no sentinel, so an empty default stays
			// "".
			m_default = str;
		}

		[LaunchableMethod("AtomComm")]
		public override string DefaultAsString() {
			return m_default;
		}
	}
}
