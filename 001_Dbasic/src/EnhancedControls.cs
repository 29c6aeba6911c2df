using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace Dbasic
{
	/// <summary>
	/// A control of the program: its name, the key of htControls, and the program it belongs to.
	/// </summary>
	public interface IEnhancedControl
	{
		string name { get; set; }
		b4p main { get; }
	}

	/// <summary>
	/// Hooks events to the subs of htSubs: a control's event to the sub "name_event", a library
	/// object's event to the sub it is given.
	/// </summary>
	public static class EnhancedEvents
	{
		// The event names of the subs and the events they stand for.
		private static readonly string[][] events = {
			new string[] { "click", "Click" },
			new string[] { "close", "FormClosing" },
			new string[] { "selectionchanged", "SelectedIndexChanged" },
			new string[] { "valuechanged", "ValueChanged" },
			new string[] { "tick", "Tick" } };

		public static void AddEvents(this IEnhancedControl control)
		{
			foreach (string[] ev in events)
			{
				control.AddRunTimeEvent(ev[0], control.name + "_" + ev[0]);
			}
		}

		public static void AddRunTimeEvent(this IEnhancedControl control, string eventName, string subName)
		{
			foreach (string[] ev in events)
			{
				if (ev[0] == eventName.ToLower(b4p.cul))
				{
					Hook(control.main, control, ev[1], subName);
				}
			}
		}

		/// <summary>
		/// Runs the sub subName on each netEvent of o; an event with no sub does nothing.
		/// </summary>
		public static void Hook(b4p main, object o, string netEvent, string subName)
		{
			object sub = main.htSubs[subName.ToLower(b4p.cul)];
			EventInfo ev = o.GetType().GetEvent(netEvent, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
			if ((sub != null) && (ev != null))
			{
				SubRunner runner = new SubRunner(o, sub);
				ev.AddEventHandler(o, ev.EventHandlerType == typeof(FormClosingEventHandler) ? (Delegate)new FormClosingEventHandler(runner.Run) : new EventHandler(runner.Run));
			}
		}

		private class SubRunner
		{
			private object o;
			private object sub;

			public SubRunner(object o, object sub)
			{
				this.o = o;
				this.sub = sub;
			}

			// The combo's sub takes the new index and value; the other subs take nothing.
			public void Run(object sender, EventArgs e)
			{
				if (sub is del2)
				{
					((del2)sub)(((ComboBox)o).SelectedIndex.ToString(b4p.cul), ((ComboBox)o).Text);
				}
				else
				{
					((del0)sub)();
				}
			}
		}
	}
}

namespace Dbasic.EnhancedControls
{
	/// <summary>
	/// The link to library objects: their names, their events and the controls they are put on.
	/// </summary>
	public class CEnhancedObject
	{
		private b4p main;
		public Hashtable htShemotAzamim = new Hashtable();

		public CEnhancedObject(b4p main)
		{
			this.main = main;
		}

		public Control GetControlStringOrRef(string module, string name)
		{
			return (Control)main.htControls[("__" + module + "_" + name).ToLower(b4p.cul)];
		}

		/// <summary>
		/// Library objects raise their events with the sender {object, event name}; this runs the
		/// sub "objectname_eventname".
		/// </summary>
		public void MetapelEruim(object sender, EventArgs e)
		{
			object[] source = (object[])sender;
			object sub = main.htSubs[(htShemotAzamim[source[0]] + "_" + source[1]).ToLower(b4p.cul)];
			if (sub != null)
			{
				((del0)sub)();
			}
		}

		public void AddRunTimeEvent(object o, string name, string eventName, string subName)
		{
			EnhancedEvents.Hook(main, o, eventName, subName);
		}
	}

	/// <summary>
	/// A window with a 240 x 270 drawing surface, and an optional fore layer painted over it with
	/// transColor as its transparent colour.
	/// </summary>
	public class CEnhancedForm : Form, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public bool cancelClose;
		private Bitmap surface = new Bitmap(240, 270);
		private Bitmap foreSurface;
		public Graphics graphics;
		public Graphics foreGraphics;

		public CEnhancedForm(b4p main)
		{
			this.main = main;
			ClientSize = surface.Size;
			graphics = Graphics.FromImage(surface);
		}

		public bool ForeLayer
		{
			get { return foreSurface != null; }
			set
			{
				foreSurface = value ? new Bitmap(surface.Width, surface.Height) : null;
				foreGraphics = value ? Graphics.FromImage(foreSurface) : null;
				if (value)
				{
					foreGraphics.FillRectangle(main.foreBrush, 0, 0, surface.Width, surface.Height);
				}
				Invalidate();
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			e.Graphics.DrawImage(surface, 0, 0);
			if (foreSurface != null)
			{
				ImageAttributes attributes = new ImageAttributes();
				attributes.SetColorKey(main.transColor, main.transColor);
				e.Graphics.DrawImage(foreSurface, new Rectangle(Point.Empty, surface.Size), 0, 0, surface.Width, surface.Height, GraphicsUnit.Pixel, attributes);
			}
			base.OnPaint(e);
		}

		public void drawImage(Graphics g, Image image, int x, int y)
		{
			g.DrawImage(image, x, y, image.Width, image.Height);
			Invalidate();
		}

		public void drawImage(Graphics g, Image image, int left, int top, int right, int bottom)
		{
			g.DrawImage(image, Rectangle.FromLTRB(left, top, right, bottom));
			Invalidate();
		}

		public void drawString(Graphics g, string text, double size, int left, int top, int right, int bottom, Color color)
		{
			using (Font font = new Font(Font.Name, (float)size))
			{
				g.DrawString(text, font, new SolidBrush(color), RectangleF.FromLTRB(left, top, right, bottom));
			}
			Invalidate();
		}

		/// <summary>
		/// A line from (x1, y1) to (x2, y2), or the box with these corners, filled or not.
		/// </summary>
		public void line(Graphics g, int x1, int y1, int x2, int y2, Color color, bool box, bool fill)
		{
			Rectangle rect = Rectangle.FromLTRB(Math.Min(x1, x2), Math.Min(y1, y2), Math.Max(x1, x2), Math.Max(y1, y2));
			if (!box)
			{
				g.DrawLine(new Pen(color), x1, y1, x2, y2);
			}
			else if (fill)
			{
				g.FillRectangle(new SolidBrush(color), rect);
			}
			else
			{
				g.DrawRectangle(new Pen(color), rect);
			}
			Invalidate();
		}

		public void circle(Graphics g, int x, int y, int radius, Color color, bool fill)
		{
			Rectangle rect = new Rectangle(x - radius, y - radius, 2 * radius, 2 * radius);
			if (fill)
			{
				g.FillEllipse(new SolidBrush(color), rect);
			}
			else
			{
				g.DrawEllipse(new Pen(color), rect);
			}
			Invalidate();
		}

		/// <summary>
		/// The first form shown is the main form, on which the program's message loop runs; the
		/// others are shown over it.
		/// </summary>
		public void show()
		{
			ClientSize = surface.Size;
			if (main.mainForm == null)
			{
				main.mainForm = this;
				main.shownForm = this;
				return;
			}
			if (this != main.mainForm)
			{
				Owner = main.mainForm;
			}
			Show();
			Activate();
		}

		public void close()
		{
			Hide();
		}

		/// <summary>
		/// Runs the form's close sub, which may set cancelClose to keep it open. A form other than
		/// the main one is hidden, so that it can be shown again; closing the main form ends the
		/// program.
		/// </summary>
		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			if (main.quitFlag)
			{
				return;
			}
			cancelClose = false;
			base.OnFormClosing(e);
			e.Cancel = cancelClose || (this != main.mainForm);
			if (!cancelClose && e.Cancel)
			{
				Hide();
			}
		}

		protected override void OnFormClosed(FormClosedEventArgs e)
		{
			base.OnFormClosed(e);
			if (this == main.mainForm)
			{
				main.CloseProgram();
			}
		}
	}

	public class CEnhancedMenu : MenuItem, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }

		public CEnhancedMenu(b4p main)
		{
			this.main = main;
		}

		/// <summary>
		/// Puts the item on the main menu of the form parentName, or under the menu parentName.
		/// </summary>
		public void AddToObject(string parentName)
		{
			object parent = main.htControls[parentName];
			if (parent is Form)
			{
				if (((Form)parent).Menu == null)
				{
					((Form)parent).Menu = new MainMenu();
				}
				((Form)parent).Menu.MenuItems.Add(this);
			}
			else
			{
				((MenuItem)parent).MenuItems.Add(this);
			}
		}
	}

	/// <summary>
	/// A button that shows its Text over MyBitmap, stretched, centred or at its own size.
	/// </summary>
	public class CEnhancedImageButton : Control, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public string imageMode = "cNormalImage";
		public bool Transparent;
		private Bitmap bitmap;

		public CEnhancedImageButton(b4p main)
		{
			this.main = main;
		}

		public Bitmap MyBitmap
		{
			get { return bitmap; }
			set { bitmap = value; Invalidate(); }
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			if (!Transparent)
			{
				e.Graphics.Clear(BackColor);
			}
			if (bitmap != null)
			{
				if (imageMode == "cStretchImage")
				{
					e.Graphics.DrawImage(bitmap, ClientRectangle);
				}
				else if (imageMode == "cCenterImage")
				{
					e.Graphics.DrawImage(bitmap, (Width - bitmap.Width) / 2, (Height - bitmap.Height) / 2, bitmap.Width, bitmap.Height);
				}
				else
				{
					e.Graphics.DrawImage(bitmap, 0, 0, bitmap.Width, bitmap.Height);
				}
			}
			StringFormat format = new StringFormat();
			format.LineAlignment = StringAlignment.Center;
			format.Alignment = imageMode == "cStretchImage" ? StringAlignment.Near : StringAlignment.Center;
			e.Graphics.DrawString(Text, Font, new SolidBrush(ForeColor), ClientRectangle, format);
		}

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			Invalidate();
		}
	}

	public class CEnhancedButton : Button, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedButton(b4p main) { this.main = main; }
	}

	public class CEnhancedLabel : Label, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedLabel(b4p main) { this.main = main; }
	}

	public class CEnhancedTextBox : TextBox, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedTextBox(b4p main) { this.main = main; }
		public bool multiline { get { return Multiline; } set { Multiline = value; } }
	}

	public class CEnhancedCombo : ComboBox, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedCombo(b4p main) { this.main = main; DropDownStyle = ComboBoxStyle.DropDownList; }
	}

	public class CEnhancedNumUpDown : NumericUpDown, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedNumUpDown(b4p main) { this.main = main; }
	}

	public class CEnhancedListBox : ListBox, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedListBox(b4p main) { this.main = main; }
	}

	public class CEnhancedPanel : Panel, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedPanel(b4p main) { this.main = main; }
	}

	public class CEnhancedTimer : Timer, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedTimer(b4p main) { this.main = main; }
	}

	/// <summary>
	/// A picture laid out by MyImageMode: cStretchImage, cCenterImage or cNormalImage.
	/// </summary>
	public class CEnhancedImage : PictureBox, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public CEnhancedImage(b4p main) { this.main = main; }
		public Bitmap MyBitmap { get { return (Bitmap)Image; } set { Image = value; } }

		public string MyImageMode
		{
			set { SizeMode = value == "cStretchImage" ? PictureBoxSizeMode.StretchImage : value == "cCenterImage" ? PictureBoxSizeMode.CenterImage : PictureBoxSizeMode.Normal; }
		}
	}

	/// <summary>
	/// A grid over dataTable, a table of strings, whose columns the table style names in file
	/// order.
	/// </summary>
	public class CEnhancedTable : DataGrid, IEnhancedControl
	{
		public string name { get; set; }
		public b4p main { get; private set; }
		public DataTable dataTable;

		public CEnhancedTable(b4p main, string name)
		{
			this.main = main;
			this.name = name;
			dataTable = new DataTable(name);
			DataGridTableStyle style = new DataGridTableStyle();
			style.MappingName = name;
			TableStyles.Add(style);
			DataSource = dataTable;
		}

		public Color propColor
		{
			get { return BackColor; }
			set { BackColor = value; }
		}

		/// <summary>
		/// Adds a row for each line of the file. The first line is skipped when it is a header;
		/// with createColumns the table's columns are replaced by the file's, named by the header
		/// or "Column1", "Column2" ... when the file has none.
		/// </summary>
		public void LoadCSV(string file, char sep, bool headerExist, bool createColumns)
		{
			string[] lines = File.ReadAllLines(file, System.Text.Encoding.UTF8);
			if (createColumns)
			{
				dataTable.Columns.Clear();
				TableStyles[0].GridColumnStyles.Clear();
			}
			for (int i = 0; i < lines.Length; i++)
			{
				string[] fields = lines[i].Split(sep);
				if ((i == 0) && createColumns)
				{
					for (int j = 0; j < fields.Length; j++)
					{
						DataGridTextBoxColumn column = new DataGridTextBoxColumn();
						column.MappingName = column.HeaderText = headerExist ? fields[j] : "Column" + (j + 1).ToString(b4p.cul);
						dataTable.Columns.Add(column.MappingName, typeof(string));
						TableStyles[0].GridColumnStyles.Add(column);
					}
				}
				if (((i > 0) || !headerExist) && (lines[i] != ""))
				{
					dataTable.Rows.Add(fields);
				}
			}
		}

		public object GetCell(string column, int row, bool throughView)
		{
			return throughView ? dataTable.DefaultView[row][column] : dataTable.Rows[row][column];
		}
	}
}
