using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Whether a field kind's layout sizes are preferred or ignored when a view lays it out.
    /// </summary>
    public enum ReqConst
    {
        Prefer,
        Ignore,
    }

    /// <summary>
    /// How a field kind's layout size grows.
    /// </summary>
    public enum StepConst
    {
        ByStep,
    }

    /// <summary>
    /// The token under which a field kind is stored.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    public class DataValueAttribute : Attribute
    {
        public DataValueAttribute(string value)
        {
            Value = value;
        }

        public string Value { get; private set; }
    }

    /// <summary>
    /// Layout hints of a field kind: minimum width, preferred width, height and how they apply.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    public class DataStyleAttribute : Attribute
    {
        public DataStyleAttribute(int minimumWidth, int width, int height, ReqConst requirement, StepConst step)
        {
            MinimumWidth = minimumWidth;
            Width = width;
            Height = height;
            Requirement = requirement;
            Step = step;
        }

        public int MinimumWidth { get; private set; }
        public int Width { get; private set; }
        public int Height { get; private set; }
        public ReqConst Requirement { get; private set; }
        public StepConst Step { get; private set; }
    }

    /// <summary>
    /// Order in which a property category is shown in a property grid.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class CategoryOrderAttribute : Attribute
    {
        public CategoryOrderAttribute(string category, int order)
        {
            Category = category;
            Order = order;
        }

        public string Category { get; private set; }
        public int Order { get; private set; }
    }

    /// <summary>
    /// Why an object is duplicated.
    /// </summary>
    public enum DuplicationTypes
    {
        ForUse,
        ForReference,
        ForInheriting,
        ForEditing,
        RestoreFromEditing,
        RestoreFromReference,
        BareCopy,
    }

    /// <summary>
    /// The step of a duplication that DuplicateStatusInformer is told about.
    /// </summary>
    public enum DuplicationStatus
    {
        Original,
        AfterInstantiation,
        BeforeApplyingState,
        AfterApplyingState,
        BeforeRecursingChildren,
        AfterRecursingChildren,
    }

    /// <summary>
    /// Raised by a container after a child is added.
    /// </summary>
    public delegate void AddChildHandler(ICommBase child);

    /// <summary>
    /// A factory that creates a comm object from a type name, or returns null for an unknown name.
    /// </summary>
    public delegate ICommBase CreateCommHandler(string type);

    /// <summary>
    /// Raised by an atom after its value changed, with the value it had before.
    /// </summary>
    public delegate void AtomValueChanged<T>(T oldValue);

    /// <summary>
    /// Anything that carries a name.
    /// </summary>
    public interface IName
    {
        string Name { get; set; }
    }

    /// <summary>
    /// An atom whose value is a quantity in units.
    /// </summary>
    public interface IUnitsComm
    {
        string Quantity { get; set; }
        string PreferredUnits { get; set; }
    }

    public interface IUnitsComm<T> : IUnitsComm, IAtomComm<T>
    {
    }
}
