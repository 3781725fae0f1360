/*
 * Defines a tab view spec for an editor group that carries one free-text "editable type" string,
 * marked as a text state property. The constructor presets the inherited control type and resource
 * id.
 */
using System;
using System.ComponentModel;

using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;


namespace Welvoro.Comm.Gui.ViewSpecs {
	public class EditorGroupViewSpec : TabViewSpec, IEditorGroupViewSpec {

		#region Private members

		protected string m_editableType;

		#endregion

		#region Public Properties

		/// <summary>
		/// The type of the editable object.
		/// </summary>
		[StateProperty(FieldTypes.Text)]
		[Category("EditorGroupViewSpec"),
		Description("The type of the object to be edited.")]
		public string EditableType {
			get { return m_editableType; }
			set { m_editableType = value; }
		}
		#endregion

		/// <summary>
		/// Sets the inherited fields at construction, so each instance, including subclasses such
		/// as the library editor, starts as an editor group with this icon resource.
		/// </summary>
		public	EditorGroupViewSpec() {
			m_type = ControlTypes.EditorGroup;
			m_resourceId = "AddExp.ico";
		}


	}

}
