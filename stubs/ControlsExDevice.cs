// Stand-in for the ControlsExDevice library's input box: Microsoft.VisualBasic's InputBox.
namespace ControlsExDevice
{
	public class InputBox
	{
		/// <summary>
		/// The text entered, "" on Cancel.
		/// </summary>
		public string Show(string prompt, string title, string defaultText, int x, int y)
		{
			return Microsoft.VisualBasic.Interaction.InputBox(prompt, title, defaultText, x, y);
		}
	}
}
