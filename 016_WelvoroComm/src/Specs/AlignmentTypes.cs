/*
 * Alignment choices: None 0, Default 1, nine positions from LeftTop 2 to RightBottom 10, five
 * docks from 11 to 15, and two anchors at 16 and 17.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Specs
{
    public enum AlignmentTypes { None = 0, Default = 1, LeftTop = 2, LeftMiddle = 3, LeftBottom = 4, CenterTop = 5, CenterMiddle = 6, CenterBottom = 7, RightTop = 8, RightMiddle = 9, RightBottom = 10, DockTop = 11, DockLeft = 12, DockRight = 13, DockBottom = 14, DockFill = 15, AnchorFill = 16, AnchorLeftTopRight = 17 }
}
