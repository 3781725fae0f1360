/*
 * Decides whether the script may run: only for an "ApplyValues" rule action on an EditorViewSpec
 * target whose GUI aid returns a TileRow front copy.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Scripts
{
	[Welvoro.Comm.Utils.CompiledScript( "TileRowEditorApply" )]
public partial class TileRowEditorApply: CompiledScriptEntry
{
    public override bool CanRun( ICommContext context )
    {
        bool cancel = false;
        dynamic item = context.GetDataItem( "RuleAction" );
if ( !( Equals( item, "ApplyValues" ) ) )
{
            cancel = true;
        }
        dynamic target = context.GetObject( "Target" );
if ( !cancel && !( CommFactory.IsOfType( target.GetType(), "EditorViewSpec" ) ) )
{
            cancel = true;
        }
        // The front copy is fetched only after the earlier checks pass. Otherwise it stays null,
        // and the !cancel test below short-circuits before GetType is called on it.
        dynamic frontCopy = cancel ? null : ( ( IGuiSetupAid )( target.GetGuiAid() ) ).GetFrontCopy( context );
if ( !cancel && !( CommFactory.IsOfType( frontCopy.GetType(), "TileRow" ) ) )
{
            cancel = true;
        }
        return !cancel;
    }    
}
}
