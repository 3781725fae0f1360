/*
 * Holds choice values, their labels and the available choices as strings.
 */
namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IChoiceView
	{
		string Choices { get; set; }
		string ChoiceLabels { get; set; }
		string AvailableChoices { get; set; }
	}
}
