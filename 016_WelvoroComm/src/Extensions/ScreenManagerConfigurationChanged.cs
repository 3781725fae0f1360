/*
 * Parameterless void signature for the screen manager's configuration change event.
 */
namespace Welvoro.Comm.Extensions
{
    public delegate void ScreenManagerConfigurationChanged();
}
