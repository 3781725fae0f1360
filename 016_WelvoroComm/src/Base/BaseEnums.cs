/*
 * Enumerations that classify stored fields, choose how a field's text is parsed, and select which
 * slices of an object's state are read or written. FieldTypes members carry attributes giving a
 * display label, a data value string and a category, and most also carry a DataStyle attribute.
 * ParseTypes is a plain ordered list, while StateTypes is a bit-flag set whose members are meant
 * to be combined.
 */
#region "Using Declarations"

    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Security.Permissions;
#endregion

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Members after Unknown take implicit sequential values, so String10 is 1 and GUID is 22.
    /// Inserting a member shifts every later value, while Custom is pinned at 1001 and stays put.
    /// The attribute text does not always match the member name: File maps to the DataValue
    /// "FileData", ImageFile to "FileGraph", and Boolean's Description reads "Bool". Lookups by
    /// attribute text must use those strings.
    /// </summary>
    public enum FieldTypes
    {
        [Description("Unknown"), DataValue("Unknown"), Category("General")]
        Unknown = 0,
        [Description("String10"), DataValue("String10"), Category("Strings"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        String10,
        [Description("String20"), DataValue("String20"), Category("Strings"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        String20,
        [Description("String50"), DataValue("String50"), Category("Strings"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        String50,
        [Description("String255"), DataValue("String255"), Category("Strings"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        String255,
        [Description("String500"), DataValue("String500"), Category("Strings"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        String500,
        [Description("Text"), DataValue("Text"), Category("Strings"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        Text,
        /// <summary>
        /// Boolean, Date and TimeSpan carry no DataStyle attribute, so code that reads DataStyle
        /// has to cope with it being absent for these members.
        /// </summary>
        [Description("Bool"), DataValue("Bool"), Category("Numerical")]
        Boolean,
        /// <summary>
        /// The numeric types pass zeros as the first three DataStyle arguments, where the string,
        /// list and other types pass 90, 300 and 26.
        /// </summary>
        [Description("Integer"), DataValue("Integer"), Category("Numerical"), DataStyle(0, 0, 0, ReqConst.Prefer, StepConst.ByStep)]
        Integer,
        [Description("Long"), DataValue("Long"), Category("Numerical"), DataStyle(0, 0, 0, ReqConst.Prefer, StepConst.ByStep)]
        Long,
        [Description("Float"), DataValue("Float"), Category("Numerical"), DataStyle(0, 0, 0, ReqConst.Prefer, StepConst.ByStep)]
        Float,
        [Description("Double"), DataValue("Double"), Category("Numerical"), DataStyle(0, 0, 0, ReqConst.Prefer, StepConst.ByStep)]
        Double,
        [Description("Blob"), DataValue("Blob"), Category("Other"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        Blob,
        /// <summary>
        /// File, CommList and ImageFile are the only members given ReqConst.Ignore; every other
        /// member with a DataStyle uses ReqConst.Prefer.
        /// </summary>
        [Description("File"), DataValue("FileData"), Category("Other"), DataStyle(90, 300, 26, ReqConst.Ignore, StepConst.ByStep)]
        File,
        [Description("String List"), DataValue("StringList"), Category("Lists"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        StringList,
        [Description("Integer List"), DataValue("IntegerList"), Category("Lists"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        IntegerList,
        [Description("Double List"), DataValue("DoubleList"), Category("Lists"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        DoubleList,
        [Description("Date"), DataValue("Date"), Category("Other")]
        Date,
        [Description("Time Span"), DataValue("TimeSpan"), Category("Other")]
        TimeSpan,
        /// <summary>
        /// CommList is the only member that passes 50 rather than 26 as its third DataStyle
        /// argument.
        /// </summary>
        [Description("CommList"), DataValue("CommList"), Category("Lists"), DataStyle(90, 300, 50, ReqConst.Ignore, StepConst.ByStep)]
        CommList,
        [Description("Image File"), DataValue("FileGraph"), Category("Other"), DataStyle(90, 300, 26, ReqConst.Ignore, StepConst.ByStep)]
        ImageFile,
        [Description("Expression"), DataValue("Expression"), Category("Scripts"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        Expression,
        [Description("GUID"), DataValue("GUID"), Category("Unique ID"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        GUID,
        [Description("Custom"), DataValue("Custom"), Category("Custom"), DataStyle(90, 300, 26, ReqConst.Prefer, StepConst.ByStep)]
        Custom = 1001
    }

    /// <summary>
    /// Values run from 0 to 6, and each NoNewLines member sits exactly three places after its
    /// counterpart. For example, VariableReplaceOnly is 1 and VariableReplaceOnlyNoNewLines is 4.
    /// </summary>
    public enum ParseTypes
    {
        NoParsing = 0,
        VariableReplaceOnly,
        RunAsScript,
        RunAsTemplate,
        VariableReplaceOnlyNoNewLines,
        RunAsScriptNoNewLines,
        RunAsTemplateNoNewLines
    }

    /// <summary>
    /// Each member is its own bit so values can be OR-ed together; for example, Storage | Document
    /// is 17.
    /// </summary>
    [Flags]
    public enum StateTypes
    {
        Storage = 1,
        Database = 2,
        /// <summary>
        /// FullStorage is the value 3, so a HasFlag(FullStorage) test is true only when both the
        /// Storage and the Database bits are set.
        /// </summary>
        FullStorage = Storage | Database,
        InternalProcessing = 4,
        Application = 8,
        Document = 16,
        /// <summary>
        /// Custom and Custom2 sit at 512 and 1024, which leaves 32 through 256 free for new
        /// single-bit members.
        /// </summary>
        Custom = 512,
        Custom2 = 1024
    }

}
