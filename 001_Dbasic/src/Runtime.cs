using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace Dbasic
{
	/// <summary>
	/// The delegate types of htSubs: subs taking no, one or two strings.
	/// </summary>
	public delegate string del0();
	public delegate string del1(string a);
	public delegate string del2(string a, string b);

	/// <summary>
	/// The type of numbersCompare; nothing calls a member of it.
	/// </summary>
	public class CCompareNumbers
	{
	}

	/// <summary>
	/// x * new DDouble(y) is x raised to the power y.
	/// </summary>
	public struct DDouble
	{
		private double exponent;

		public DDouble(double exponent)
		{
			this.exponent = exponent;
		}

		public static double operator *(double x, DDouble y)
		{
			return Math.Pow(x, y.exponent);
		}
	}

	/// <summary>
	/// A stream the subs keep in htStreams; CloseProgram closes them all.
	/// </summary>
	public interface IStream
	{
		void Close();
	}

	public class CStreamWriter : StreamWriter, IStream
	{
		public CStreamWriter(string path, bool append, Encoding encoding) : base(path, append, encoding)
		{
		}
	}

	public class CStreamReader : StreamReader, IStream
	{
		public CStreamReader(string path, Encoding encoding) : base(path, encoding)
		{
		}
	}

	public class CStreamRandom : FileStream, IStream
	{
		public CStreamRandom(string path, FileMode mode, FileAccess access) : base(path, mode, access)
		{
		}
	}

	/// <summary>
	/// Helpers the subs call for files, art, strings and the names of controls.
	/// </summary>
	public class Other
	{
		private b4p main;

		public Other(b4p main)
		{
			this.main = main;
		}

		/// <summary>
		/// A bitmap from a file in the program's folder or from a full path. It is opened through
		/// a stream, so that MONO_IOMAP maps the backslashes in the path.
		/// </summary>
		public Bitmap GetBitmapFromString(string file)
		{
			using (FileStream fs = new FileStream(Path.IsPathRooted(file) ? file : Path.Combine(main.b4pdir, file), FileMode.Open, FileAccess.Read))
			using (Image image = Image.FromStream(fs))
			{
				return new Bitmap(image);
			}
		}

		public Bitmap GetBitmapFromResource(string name)
		{
			return new Bitmap(typeof(b4p).Assembly.GetManifestResourceStream(name));
		}

		public string SubString(string s, int start, int length)
		{
			return s.Substring(start, length);
		}

		public string GetStringFromObject(object o)
		{
			return o == null ? "" : o.ToString();
		}

		/// <summary>
		/// The names of the module's controls, without the "__module_" prefix of their
		/// htControls keys; only those on parent unless parent is "".
		/// </summary>
		public string[] GetControls(string module, string parent)
		{
			string prefix = "__" + module.ToLower(b4p.cul) + "_";
			object parentControl = main.htControls[prefix + parent.ToLower(b4p.cul)];
			ArrayList names = new ArrayList();
			foreach (DictionaryEntry entry in main.htControls)
			{
				string key = (string)entry.Key;
				if (key.StartsWith(prefix) && (parent == "" || (entry.Value is Control && ((Control)entry.Value).Parent == parentControl)))
				{
					names.Add(key.Substring(prefix.Length));
				}
			}
			return (string[])names.ToArray(typeof(string));
		}

		/// <summary>
		/// The kind of the control, such as Form, Label, ImageButton or ComboBox.
		/// </summary>
		public string ControlType(string module, string name)
		{
			string type = main.htControls["_" + FixRuntimeControlName(name, module).ToLower(b4p.cul)].GetType().Name.Replace("CEnhanced", "");
			return type == "Combo" ? "ComboBox" : type;
		}

		public string FixRuntimeControlName(string name, string module)
		{
			return "_" + module + "_" + name;
		}
	}
}
