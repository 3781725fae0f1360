/*
 * Describes assessment results for display. A single assessment carries a label and a value, each
 * with its own font, text and color, plus a status and a view format. A group adds a title with
 * font, text and color on top of the enumerable container contracts. Both produce an IGuiSpec for
 * a given ICommContext, and IUsesDataAssessment marks a type that holds a root group and can
 * rebuild its data.
 */
using System.Collections.Generic;
using System.Drawing;

namespace Welvoro.CoolSim.Interfaces
{
    #region Assessment

    /// <summary>
    /// Unknown is 0 and therefore the default status until something sets another value.
    /// </summary>
    public enum DataAssesmentViewStatusType
    {
        Unknown,
        OK,
        Failed,
        Error,
        Warning,
        Skipped
    }

    /// <summary>
    /// PlainText is 0 and so the default format. RawState is the last member, at 5.
    /// </summary>
    public enum DataAssesmementViewType
    {
        PlainText,
        HTML,
        PDF,
        RichText,
        XML,
        RawState
    }

    public interface IDataAssessment : Welvoro.Comm.Containers.IDocumentComm, System.ICloneable, System.Collections.Generic.IEnumerable<Welvoro.Comm.Base.ICommBase>, System.Collections.IEnumerable, Welvoro.Comm.Containers.IGuidComm, Welvoro.Comm.Containers.IVersionedComm, Welvoro.Comm.Base.IContainerComm, Welvoro.Comm.Base.ICommBase, Welvoro.Comm.Extensions.IFileConnect
    {
        Welvoro.CoolSim.Interfaces.DataAssesmementViewType ViewType { get; set; }
        Welvoro.CoolSim.Interfaces.DataAssesmentViewStatusType ViewStatusType { get; set; }

        /// <summary>
        /// Fonts are held as strings rather than Font objects, so this interface carries no
        /// disposable GDI resources.
        /// </summary>
        string LabelFont { get; set; }
        string LabelText { get; set; }
        System.Drawing.Color LabelColor { get; set; }

        string ValueFont { get; set; }
        string ValueText { get; set; }
        System.Drawing.Color ValueColor { get; set; }

        /// <summary>
        /// Takes the same ICommContext that RebuildAssessmentData receives, so a view can be built
        /// from the same context the data was rebuilt with.
        /// </summary>
        Welvoro.Comm.Specs.IGuiSpec GetAssessmentView(Welvoro.Comm.Context.ICommContext context);
    }

    public interface IDataAssessmentGroup : Welvoro.Comm.Containers.IDocumentComm, System.ICloneable, System.Collections.Generic.IEnumerable<Welvoro.Comm.Base.ICommBase>, System.Collections.IEnumerable, Welvoro.Comm.Containers.IGuidComm, Welvoro.Comm.Containers.IVersionedComm, Welvoro.Comm.Base.IContainerComm, Welvoro.Comm.Base.ICommBase, Welvoro.Comm.Extensions.IFileConnect
    {
        string TitleFont { get; set; }
        string TitleText { get; set; }
        System.Drawing.Color TitleColor { get; set; }

        Welvoro.Comm.Specs.IGuiSpec GetAssessmentView(Welvoro.Comm.Context.ICommContext context);
    }

    public interface IUsesDataAssessment
    {
        /// <summary>
        /// Settable, so a caller can replace the whole assessment tree at once rather than editing
        /// it in place.
        /// </summary>
        Welvoro.CoolSim.Interfaces.IDataAssessmentGroup DataAssessmentRoot { get; set; }

        void RebuildAssessmentData(Welvoro.Comm.Context.ICommContext context);
    }
    #endregion Assessment
}
