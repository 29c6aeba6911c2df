using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Dbasic;
using Dbasic.EnhancedControls;
using Timer = System.Windows.Forms.Timer;

/// <summary>
/// Runs the program as b4p.Main joins it, does a job through its controls once the message loop
/// runs, answers its modal boxes, and puts back the files it writes beside itself.
/// </summary>
public static class Harness
{
	public static readonly string Dir = Path.GetDirectoryName(typeof(b4p).Assembly.Location);
	private const BindingFlags All = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;

	/// <summary>
	/// Starts the program with keigai.ini as given (none for null), runs job on it, then closes
	/// its main window; keigai.ini, lpcur.* and the KML files are removed afterwards.
	/// </summary>
	public static void Run(Action<b4p> job, string ini = null)
	{
		Exception failure = null;
		Thread thread = new Thread(() =>
		{
			Timer timer = new Timer { Interval = 50 };
			timer.Tick += (s, e) =>
			{
				CEnhancedForm form = Application.OpenForms.OfType<CEnhancedForm>().FirstOrDefault();
				if (form == null)
				{
					return;
				}
				timer.Stop();
				try
				{
					job(form.main);
				}
				catch (Exception ex)
				{
					failure = ex;
				}
				if (!form.main.quitFlag)
				{
					form.main.quitFlag = true;
					form.main.mainForm.Close();
				}
			};
			timer.Start();
			new b4p(new string[0]);
			timer.Dispose();
		});
		Clean();
		if (ini != null)
		{
			File.WriteAllText(Path.Combine(Dir, "keigai.ini"), ini);
		}
		try
		{
			thread.Start();
			thread.Join();
		}
		finally
		{
			Clean();
		}
		if (failure != null)
		{
			throw new Exception("The job failed: " + failure.Message, failure);
		}
	}

	private static void Clean()
	{
		foreach (string file in new[] { "keigai.ini", "lpcur.ini", "lpcur.jpg" })
		{
			File.Delete(Path.Combine(Dir, file));
		}
		foreach (string file in Directory.GetFiles(Path.Combine(Dir, "gsky"), "*.kml"))
		{
			File.Delete(file);
		}
	}

	/// <summary>
	/// Does action, answering each message box it shows with answer and each input box with
	/// input (null: Cancel); gives the texts of the message boxes.
	/// </summary>
	public static List<string> Answering(DialogResult answer, Action action, string input = null)
	{
		List<string> texts = new List<string>();
		Timer timer = new Timer { Interval = 50 };
		timer.Tick += (s, e) =>
		{
			foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToArray())
			{
				if (box.GetType().Name == "MessageBoxForm")
				{
					texts.Add((string)box.GetType().GetField("msgbox_text", All).GetValue(box));
					box.DialogResult = answer;
				}
				else
				{
					box.Controls.OfType<TextBox>().Single().Text = input ?? "";
					box.Controls.OfType<Button>().Single(b => b.Text == (input == null ? "Cancel" : "OK")).PerformClick();
				}
			}
		};
		timer.Start();
		try
		{
			action();
		}
		finally
		{
			timer.Dispose();
		}
		return texts;
	}

	/// <summary>
	/// Lets the message loop run until done holds or ms milliseconds have passed.
	/// </summary>
	public static void Pump(Func<bool> done, int ms = 5000)
	{
		DateTime end = DateTime.Now.AddMilliseconds(ms);
		while (!done() && DateTime.Now < end)
		{
			Application.DoEvents();
			Thread.Sleep(20);
		}
	}

	public static T Field<T>(b4p main, string name)
	{
		return (T)typeof(b4p).GetField(name, All).GetValue(main);
	}

	public static void SetField(object o, string name, object value)
	{
		o.GetType().GetField(name, All).SetValue(o, value);
	}

	public static string Sub(b4p main, string name, params string[] args)
	{
		return (string)((Delegate)main.htSubs[name]).DynamicInvoke(args);
	}

	/// <summary>
	/// Clicks a menu item, or a control as the user's click does.
	/// </summary>
	public static void Click(b4p main, string name)
	{
		object control = main.htControls[name];
		if (control is MenuItem)
		{
			((MenuItem)control).PerformClick();
		}
		else
		{
			typeof(Control).GetMethod("OnClick", All).Invoke(control, new object[] { EventArgs.Empty });
		}
	}

	/// <summary>
	/// The pixel at x, y of a form's drawing surface.
	/// </summary>
	public static System.Drawing.Color Pixel(b4p main, string form, int x, int y)
	{
		object surface = typeof(CEnhancedForm).GetField("surface", All).GetValue(main.htControls[form]);
		return ((System.Drawing.Bitmap)surface).GetPixel(x, y);
	}
}
