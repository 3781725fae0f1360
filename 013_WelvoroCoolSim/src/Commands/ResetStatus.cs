/*
 * Lists the reset progress states, from Idle at 0 through ResetStart at 8.
 */
namespace Welvoro.CoolSim.Commands
{
    public enum ResetStatus
    {
        Idle = 0,
        BackingUpData = 1,
        ResettingPreferences = 2,
        CheckingDatabase = 3,
        CheckingLibrary = 4,
        SectionFailed = 5,
        SectionPassed = 6,
        ResetComplete = 7,
        ResetStart = 8
    }
}
