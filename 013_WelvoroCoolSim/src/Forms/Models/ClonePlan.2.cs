namespace Welvoro.CoolSim.Forms.Models
{
}
