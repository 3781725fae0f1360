/*
 * Controls a window: wait cursors, modal and topmost setup relative to another form, sizing,
 * closing, hiding, busy state, and bringing it to the front.
 */
namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IForm
	{
		bool UseWaitCursorForAll { get; set; }
		bool UseWaitCursorForSelf { get; set; }

		void PrepareForModal( IForm other );
		void AssignTopmost( IForm other );
		void UpdateWindowSize();
		bool HasSecondScreen();
		void ForceClose();
		void Hide();
		void LayoutIsComplete();
		object GetActiveForm();
		void SetBusy( bool isBusy );
		void BringToFront();
	}
}
