// Stand-in for the NotifyIconNS library: a tray icon, on Windows Forms' NotifyIcon. Its Click
// comes with the sender {this, "Click"}, as the program's library objects raise their events.
using System;
using System.Drawing;

namespace NotifyIconNS
{
	public class NotifyIcon
	{
		private System.Windows.Forms.NotifyIcon icon = new System.Windows.Forms.NotifyIcon();
		public event EventHandler Click;

		public NotifyIcon()
		{
			icon.Icon = SystemIcons.Application;
			icon.Click += delegate(object sender, EventArgs e)
			{
				if (Click != null)
				{
					Click(new object[] { this, "Click" }, e);
				}
			};
		}

		public void Add()
		{
			icon.Visible = true;
		}
	}
}
