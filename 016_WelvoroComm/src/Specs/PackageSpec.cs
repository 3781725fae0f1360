/*
 * Holds a package's document file filter and its application's name, author, date and version as
 * string state properties, each declared as a Text field and starting as an empty string.
 */
using System.ComponentModel;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Specs
{
	/// <summary>
	/// Spec of an application package: the file filter of its documents and the name, author,
	/// date and version of the application that writes them.
	/// </summary>
	public class PackageSpec : SpecBase, IPackageSpec
	{
		/// <summary>
		/// Fields start as empty strings rather than null, so a new spec reads "" for each
		/// property.
		/// </summary>
		protected string m_filter = string.Empty;
		protected string m_applicationName = string.Empty;
		protected string m_applicationAuthor = string.Empty;
		protected string m_applicationDate = string.Empty;
		protected string m_applicationVersion = string.Empty;

		/// <summary>
		/// Text carries no length; the Firebird handler creates it as BLOB SUB_TYPE TEXT.
		/// </summary>
		[StateProperty(FieldTypes.Text)]
		[Category("PackageSpec")]
		[Description("File filter of the package's documents")]
		public virtual string Filter
		{
			get { return m_filter; }
			set { m_filter = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("PackageSpec")]
		[Description("Name of the application")]
		public virtual string ApplicationName
		{
			get { return m_applicationName; }
			set { m_applicationName = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("PackageSpec")]
		[Description("Author of the application")]
		public virtual string ApplicationAuthor
		{
			get { return m_applicationAuthor; }
			set { m_applicationAuthor = value; }
		}

		/// <summary>
		/// ApplicationDate is a Text field, not a Date field, so it is kept as free text with no
		/// date format applied.
		/// </summary>
		[StateProperty(FieldTypes.Text)]
		[Category("PackageSpec")]
		[Description("Date of the application")]
		public virtual string ApplicationDate
		{
			get { return m_applicationDate; }
			set { m_applicationDate = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("PackageSpec")]
		[Description("Version of the application")]
		public virtual string ApplicationVersion
		{
			get { return m_applicationVersion; }
			set { m_applicationVersion = value; }
		}
	}
}
