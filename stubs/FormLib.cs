// Stand-in for the FormLib library: sets the font of a form's controls.
using System.Drawing;
using System.Windows.Forms;

namespace FormLib
{
	public class FormLib
	{
		private Form form;

		public FormLib(Form form, object program)
		{
			this.form = form;
		}

		/// <summary>
		/// Sets the control's font family, keeping its size and style.
		/// </summary>
		public void ChangeFont(Control control, string fontName)
		{
			control.Font = new Font(fontName, control.Font.Size, control.Font.Style);
		}
	}
}
