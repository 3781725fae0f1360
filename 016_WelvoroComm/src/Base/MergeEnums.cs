/*
 * Merge options as a combinable flag set, plus a single-choice action for a merge step.
 */
namespace Welvoro.Comm.Base
{
    using System;
    using System.Security.Permissions;

    /// <summary>
    /// Each member is a distinct bit. RemoveUnmatched (2048) and RemoveUnmatchedChildren (8) are
    /// separate, so setting one does not set the other.
    /// </summary>
    [Flags]
    public enum MergeTypes
    {
        Unknown = 0,

        DontIncludeEmpty = 1,
        DoOnlyRequired = 2,
        SkipDocumentContainers = 4,

        RemoveUnmatchedChildren = 8,
        RemoveUnmatchedUnderDocContainers = 16,
        RemoveNonRequiredChildren = 32,
        RemoveExcludedChildren = 64,
        MakeChildrenIntoReferences = 128,
        IgnoreChildNames = 256,
        IgnoreCaseForChildNames = 512,
        RemoveAllChildren = 1024,
        RemoveUnmatched = 2048
    }

    /// <summary>
    /// This enum is not marked Flags, and default(MergeWithAction) is Unknown.
    /// </summary>
    public enum MergeWithAction
    {
        Unknown = 0,
        Skip,
        CreateOrUpdate,
        Create,
        Remove
    }
}
