/*
 * Runs a program whose `Main` builds a `b4p` instance. The constructor sets up helper objects and
 * the program directory, calls `initialize`, `_globals` and `__main_app_start` in that order, and
 * then runs the message loop on `shownForm` if one was set. Program values are kept as text in
 * `var__main_` fields and converted to double with `cul` each time they are used, with an empty
 * string counting as zero. Controls and streams are held in `htControls` and `htStreams`, which
 * `ShowError` and `CloseProgram` walk to pause timers, close forms and release resources. The
 * remaining subs fill a list view, resize fonts, format times and build the about box.
 */
namespace Dbasic
{
	public partial class b4p
		{
		/// <summary>
		/// `ShowError` closes this form when the user chooses not to continue, and `CloseProgram`
		/// leaves it out of the forms it closes.
		/// </summary>
		public Dbasic.EnhancedControls.CEnhancedForm mainForm;
		/// <summary>
		/// The constructor runs the message loop on this form only when it is non-null after
		/// `__main_app_start`, and `CloseProgram` sets it back to null.
		/// </summary>
		public Dbasic.EnhancedControls.CEnhancedForm shownForm;
		public Dbasic.EnhancedControls.CEnhancedObject CEnhancedObject;
		public System.Collections.CaseInsensitiveComparer caseNotCompare;
		public System.Collections.Comparer caseCompare;
		public CCompareNumbers numbersCompare;
		/// <summary>
		/// Once this is true, `ShowError` returns true at once without a dialog. It is set by
		/// `CloseProgram` and by answering No in `ShowError`.
		/// </summary>
		public bool quitFlag = false;
		private Other Other;
		private string[] localVars;
		public string dateFormat;
		public string timeFormat;
		public string b4pdir;
		/// <summary>
		/// Holds "true" or "false" as text, not a bool. The constructor sets it and the about box
		/// reads it to pick its first line.
		/// </summary>
		private string cPPC;
		public System.Drawing.Color transColor = System.Drawing.Color.Violet;
		public System.Drawing.SolidBrush foreBrush =new System.Drawing.SolidBrush(System.Drawing.Color.Violet);
		/// <summary>
		/// Records the thread that ran the constructor, which is the thread that also runs the
		/// message loop.
		/// </summary>
		public System.Threading.Thread tdRunning;
		public System.Exception lastError;
		public System.Collections.Hashtable htSubs =new System.Collections.Hashtable();
		/// <summary>
		/// Maps control names to control objects. `__main_changefont` builds keys as "_" plus the
		/// fixed, lower-cased control name, and the values can be forms, timers or other objects.
		/// </summary>
		public System.Collections.Hashtable htControls =new System.Collections.Hashtable();
		public System.Text.ASCIIEncoding ae =new System.Text.ASCIIEncoding();
		public string sender = "";
		/// <summary>
		/// Every value must implement `IStream`, because `CloseProgram` casts each one to close it.
		/// </summary>
		public System.Collections.Hashtable htStreams =new System.Collections.Hashtable();
		private System.Random rnd =new System.Random();
		/// <summary>
		/// The `var__main_` string fields hold numbers as text. `_globals` sets the constants, and
		/// fields left at "" read as zero wherever the "== \"\" ? 0" pattern converts them.
		/// </summary>
		private string[] var__main_args;
		private string var__main_rad = "";
		private string var__main_m_sun = "";
		private string var__main_raz = "";
		private string var__main_s_de = "";
		private string var__main_exo_de = "";
		private string var__main_s_c2 = "";
		private string var__main_s_img = "";
		private string var__main_p_vp = "";
		private string var__main_s_sp = "";
		private string var__main_m_jup = "";
		private string var__main_ho = "";
		private string var__main_tr = "";
		private string var__main_e = "";
		private string var__main_r_sol_au = "";
		private string var__main_s_ro = "";
		private string var__main_r_sol = "";
		private string var__main_jd = "";
		private string var__main_p_va = "";
		private string var__main_lnow = "";
		private string var__main_s_tf = "";
		private string var__main_ggm = "";
		private string var__main_p_in = "";
		private string var__main_p_rd = "";
		private string var__main_lst = "";
		private string var__main_hjd0 = "";
		private string var__main_pi2 = "";
		private string var__main_p_td = "";
		private string var__main_s_rd = "";
		private string var__main_halfpi = "";
		private string var__main_r_jup = "";
		private string var__main_gl = "";
		private string var__main_sl = "";
		private string var__main_honyaku = "";
		private string var__main_gg = "";
		private string var__main_pi = "";
		private string var__main_exo_ra = "";
		private string var__main_deltat = "";
		private string var__main_sv = "";
		private string var__main_rad_sol_max = "";
		private string var__main_s_c1 = "";
		private string var__main_t = "";
		private string var__main_sbk = "";
		private string var__main_sunadded = "";
		private string var__main_lrt = "";
		private string var__main_dez = "";
		private string var__main_backlight = "";
		private string var__main_az = "";
		private string var__main_r_earth = "";
		private string var__main_tem_a = "";
		private string var__main_ep = "";
		private string var__main_p_n = "";
		private string var__main_p_m = "";
		private string var__main_p_a = "";
		private string var__main_l_sun = "";
		private string var__main_s_h = "";
		private string var__main_p_e = "";
		private string var__main_s_n = "";
		private string var__main_s_m = "";
		private string var__main_s_l = "";
		private string var__main_s_c = "";
		private string var__main_s_b = "";
		private string var__main_s_d = "";
		private string var__main_p_p = "";
		private string var__main_p_vm = "";
		private string var__main_p_v = "";
		private string var__main_s_rm = "";
		private string var__main_s_r = "";
		private string var__main_s_ra = "";
		private string var__main_zt = "";
		private string var__main_s_ab = "";
		private string var__main_spd = "";
		private string var__main_pe = "";
		private string var__main_gb = "";
		private string var__main_s_c3 = "";
		private string var__main_rad_sol_min = "";
		private string var__main_regkey = "";
		private string var__main_m_jupkg = "";
		private string var__main_au = "";
		private string var__main_b_sun = "";
		private string var__main_magsun = "";
		private string var__main_s_ri = "";
		private string var__main_exocount = "";
		private string var__main_p_vl = "";
		private string var__main_r_sun = "";
		private string var__main_s_pl = "";
		private string var__main_rv_s = "";
		private string var__main_tem_p = "";
		private object var__main_binary;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmabout;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_lababout;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmview;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_labplview;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labauwide;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numexofov;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labwhich;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttexoaphe;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttexosemi;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttexoperi;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labfov;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmtransitview;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_butttraddsun;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_labview;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmexomass;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_labgraph;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttgradii;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttgperiod;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttgsma;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttgmass;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmdetails;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_labdetails;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuswitchplanet;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuswitchstar;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuswitchunits;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmlocation;
		private Dbasic.EnhancedControls.CEnhancedTextBox __main_txtzt;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_imagebutton136;
		private Dbasic.EnhancedControls.CEnhancedCombo __main_cmbgmew;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numlondeg;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numlonmin;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numlonsec;
		private Dbasic.EnhancedControls.CEnhancedCombo __main_cmbgmns;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numlatdeg;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numlatmin;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numlatsec;
		private Dbasic.EnhancedControls.CEnhancedNumUpDown __main_numsv;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label191;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label192;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label193;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label194;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmpcount;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labpcount;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_imgbuttpcount;
		private Dbasic.EnhancedControls.CEnhancedImage __main_imgpc;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmexolist;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_imagebutton138;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuselect;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmexotransit;
		private Dbasic.EnhancedControls.CEnhancedCombo __main_cmbtransit;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_labtrname;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_butttransitview;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_butttransitdata;
		private Dbasic.EnhancedControls.CEnhancedPanel __main_pantrdata;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labe;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labnext;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttswapimage;
		private Dbasic.EnhancedControls.CEnhancedListBox __main_lstb;
		private Dbasic.EnhancedControls.CEnhancedTable __main_tbltr;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label236;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label235;
		private Dbasic.EnhancedControls.CEnhancedForm __main_frmexo;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_labgtop;
		private Dbasic.EnhancedControls.CEnhancedTimer __main_timerreg;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_prgbar;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttexoview;
		private Dbasic.EnhancedControls.CEnhancedPanel __main_panupdate;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_label225;
		private Dbasic.EnhancedControls.CEnhancedButton __main_buttupdate;
		private Dbasic.EnhancedControls.CEnhancedLabel __main_labupdate;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttview;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttexograph;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttexodata;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttnext;
		private Dbasic.EnhancedControls.CEnhancedImageButton __main_buttprev;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnufile;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuabout;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuregister;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnusep1;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnulocation;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnusep2;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnubacklight;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuminimize;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnusep3;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnuexit;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnudata;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnulistview;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnugraph;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnutransits;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnusep4;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnusavegskyoverlay;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnusavegskyplacemark;
		private Dbasic.EnhancedControls.CEnhancedMenu __main_mnupcount;
		private NotifyIconNS.NotifyIcon __main_ni;
		private int err__main_mnupcount_click;
		private int err__main_getimage;
		private int err__main_app_start;
		private talleVex.talleVex.ColumnType __main_coltype;
		private HTTP.WebResponse __main_response;
		private BinaryFile.BinaryFile __main_writer;
		private BinaryFile.BinaryFile __main_bin;
		private FormLib.FormLib __main_flb;
		private System.Hardware __main_hard;
		private ControlsExDevice.InputBox __main_input;
		private BinaryFile.BinaryFile __main_reader;
		private talleVex.talleVex.Listview __main_lv2;
		private HTTP.WebRequest __main_request;
		private talleVex.talleVex.Listview __main_lv1;
		private Registry.Registry __main_reg;
		/// <summary>
		/// A two-slot string array that `__main_showunitsdata` overwrites and passes to `AddRow`
		/// for each row.
		/// </summary>
		private object var__main_data;
		private object var__main_loc;
		private object var__main_objfile;
		private object var__main_dis;
		private object var__main_controls;
		private string[] var__main_pc;
		private object var__main_buffer;
		/// <summary>
		/// The whole program runs inside the `b4p` constructor, including the message loop, so
		/// `Main` returns only after the shown form closes or setup fails.
		/// </summary>
		private static void Main(string[] args)
			{
			new b4p(args);
			}
		/// <summary>
		/// A control that implements `IEnhancedControl` registers the event itself. Anything else,
		/// including a null lookup for an unknown name, is handed to `CEnhancedObject` together
		/// with its name.
		/// </summary>
		private void AddRuntimeEvent(string name,string eventName,string subName)
			{
			if (htControls[name] is IEnhancedControl)
				{
				((IEnhancedControl)htControls[name]).AddRunTimeEvent(eventName,subName);
				}
			else
				{
				CEnhancedObject.AddRunTimeEvent(htControls[name],name,eventName,subName);
				}
			}
		/// <summary>
		/// Treats "" and "0" as equal in either order and otherwise compares text exactly. For
		/// example, ("", "0") and ("0", "") are true, while ("0.0", "0") is false because no
		/// numeric parse happens.
		/// </summary>
		public bool CompareEqual(string lSide,string rSide)
			{
			if ((lSide == "") && (rSide == "0") ||
				((lSide == "0") && (rSide == "")))
				{
				return true;
				}
			return lSide == rSide;
			}
		/// <summary>
		/// One-sided form of `CompareEqual`: only an empty left side matches a "0" right side, so
		/// ("0", "") falls through to exact comparison and is false.
		/// </summary>
		public bool LCompareEqual(string lSide,string rSide)
			{
			if ((lSide == "") && (rSide == "0"))
				{
				return true;
				}
			return (lSide == rSide);
			}
		/// <summary>
		/// Mirror of `LCompareEqual`: only a "0" left side matches an empty right side, so ("",
		/// "0") is false here.
		/// </summary>
		public bool RCompareEqual(string lSide,string rSide)
			{
			if ((lSide == "0") && (rSide == ""))
				{
				return true;
				}
			return (lSide == rSide);
			}
		/// <summary>
		/// Reports an error raised in the named sub and asks whether to continue. It returns true
		/// when the program is quitting (already quitting, or the user answered No) and false when
		/// execution should go on. The subs in this file call it from their catch blocks and then
		/// return "" regardless.
		/// </summary>
		public bool ShowError(System.Exception ex,string subName)
			{
			// The wait cursor is reset first so the dialog is usable even if the failing sub had
			// set it.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			if (quitFlag)
				{
				return true;
				}
			// Only timers that were running are stopped and recorded, so they cannot fire again
			// while the modal dialog is open, and a Yes answer restarts exactly those and no
			// others.
			System.Collections.ArrayList disTimer = new System.Collections.ArrayList();
			System.Collections.IEnumerator ienumConId = htControls.GetEnumerator();
			while (ienumConId.MoveNext())
				{
				object control = ((System.Collections.DictionaryEntry)ienumConId.Current).Value;
				if ((control is System.Windows.Forms.Timer) &&
					(((System.Windows.Forms.Timer)control).Enabled))
					{
					((System.Windows.Forms.Timer)control).Enabled = false;
					disTimer.Add(control);
					}
				}
			// The first button, Yes, is the default, so pressing Enter continues the program.
			if (System.Windows.Forms.MessageBox.Show("An error occurred on sub " + subName + ".\r\n\r\n" +
				ex.Message + "\r\nContinue?",
				"Basic4ppc",System.Windows.Forms.MessageBoxButtons.YesNo,
				System.Windows.Forms.MessageBoxIcon.Hand,System.Windows.Forms.MessageBoxDefaultButton.Button1) ==
				System.Windows.Forms.DialogResult.No)
				{
				// Setting the flag before closing the main form makes any `ShowError` calls raised
				// during shutdown return at once without another dialog.
				quitFlag = true;
				if (mainForm != null)
					{
					mainForm.Close();
					}
				return true;
				}
			// Reached only on Yes. The timers that were disabled above are re-enabled in the order
			// they were found.
			System.Collections.IEnumerator ienumTimers = disTimer.GetEnumerator();
			while (ienumTimers.MoveNext())
				{
				((System.Windows.Forms.Timer)ienumTimers.Current).Enabled = true;
				}
			return false;
			}
		/// <summary>
		/// Shuts the program down by setting `quitFlag`, clearing `CEnhancedObject`'s
		/// `htShemotAzamim` table if present, closing every stream and then tearing down every
		/// control before emptying both tables. The main form is not closed here.
		/// </summary>
		public void CloseProgram()
			{
			quitFlag = true;
			shownForm = null;
			if (CEnhancedObject.htShemotAzamim != null)
				{
				CEnhancedObject.htShemotAzamim.Clear();
				}
			// Each stream is closed before `htStreams` is cleared, so no open stream is left
			// without a table entry.
			System.Collections.IEnumerator ienumStreams = htStreams.GetEnumerator();
			while (ienumStreams.MoveNext())
				{
				((IStream)((System.Collections.DictionaryEntry)ienumStreams.Current).Value).Close();
				}
			htStreams.Clear();
			System.Collections.IEnumerator ienumControls = htControls.GetEnumerator();
			while (ienumControls.MoveNext())
				{
				object control = ((System.Collections.DictionaryEntry)ienumControls.Current).Value;
				// Forms other than `mainForm` are closed, and timers are stopped. Other controls
				// go straight to disposal.
				if ((control is Dbasic.EnhancedControls.CEnhancedForm) && (control != mainForm))
					{
					((Dbasic.EnhancedControls.CEnhancedForm)control).Close();
					}
				else if (control is System.Windows.Forms.Timer)
					{
					((System.Windows.Forms.Timer)control).Enabled = false;
					}
				// Every non-null entry that implements `IDisposable` is disposed, including the
				// timers and closed forms above. Exceptions from `Dispose` are swallowed so the
				// loop still reaches the remaining controls.
				try
					{
					if ((control != null) && (control is System.IDisposable))
						{
						((System.IDisposable)control).Dispose();
						}
					}
				catch
					{
					}
				}
			// The table is cleared only after the enumeration ends, since changing a `Hashtable`
			// while enumerating it would throw.
			htControls.Clear();
			// A collection is forced after the control references are dropped, and the cursor is
			// then reset to the default.
			System.GC.Collect();
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
		/// <summary>
		/// Builds the runtime, then runs the program. Any exception from setup, from
		/// `__main_app_start` or from the message loop itself is shown as "Error loading program"
		/// with its message, and the program then ends.
		/// </summary>
		public b4p(string[] args)
			{
			try
				{
				CEnhancedObject = new Dbasic.EnhancedControls.CEnhancedObject(this);
				Other = new Other(this);
				dateFormat = "MM/dd/yyyy";
				timeFormat = "HH:mm";
				tdRunning = System.Threading.Thread.CurrentThread;
				// CodeBase comes back as a URI-style path, "file:\C:\..." on Windows and "file:/..."
				// under Mono. The "file:" prefix and a backslash after it are stripped below to
				// leave a plain directory.
				b4pdir = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase);
				// The flag defaults to "true". It switches to "false" only when the code base
				// starts with "file:" and the platform is not WinCE, so a path without that prefix
				// keeps "true".
				cPPC = "true";
				if (b4pdir.StartsWith("file:"))
					{
					b4pdir = b4pdir.Remove(0,5).TrimStart('\\');
					if (System.Environment.OSVersion.Platform != System.PlatformID.WinCE)
						{
						cPPC = "false";
						}
					}
				// The arguments are stored before `initialize`, so later subs can read them from
				// `var__main_args`.
				var__main_args = args;
				// The order matters: `_globals` sets the constants and arrays that
				// `__main_app_start` and later subs read.
				initialize();
				_globals();
				__main_app_start();
				// If `__main_app_start` leaves no form to show, the constructor returns without a
				// message loop and the program exits.
				if (shownForm != null)
					{
					System.Windows.Forms.Application.Run(shownForm);
					}
				}
			catch (System.Exception ee)
				{
				System.Windows.Forms.MessageBox.Show("Error loading program.\n" + ee.Message,"Basic4ppc",
					System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Hand,
					System.Windows.Forms.MessageBoxDefaultButton.Button1);
				}
			}
		/// <summary>
		/// Assigns the constants as text and allocates the shared arrays. Like every sub here, it
		/// returns "" because subs return strings.
		/// </summary>
		private string _globals()
			{
			var__main_binary = new string[]{};
			var__main_pi = "3.14159265358979";
			var__main_pi2 = "6.28318530717958";
			// pi divided by 2, about 1.5707963.
			var__main_halfpi = ((var__main_pi == "" ? 0 : System.Convert.ToDouble(var__main_pi,cul)) / 2D).ToString(cul);
			var__main_rad = "57.2957795130824";
			var__main_au = "149597870.691";
			// The tilt is converted from degrees to radians by dividing by the degrees-per-radian
			// constant in `rad`: 23.444 / 57.2957795130824 ≈ 0.40918.
			var__main_ep = (23.444 / (var__main_rad == "" ? 0 : System.Convert.ToDouble(var__main_rad,cul))).ToString(cul);
			var__main_r_earth = "6378.14";
			var__main_r_jup = "71492.5";
			var__main_r_sol = "695500";
			var__main_r_sol_au = "0.00464913";
			var__main_m_jup = "1.8987919344e+30";
			var__main_m_jupkg = "1.89879e+27";
			var__main_m_sun = "1.9891e+33";
			var__main_spd = "86400";
			var__main_gg = "6.67259E-08";
			var__main_ggm = "6.67259E-10";
			var__main_sbk = "5.6693E-08";
			var__main_backlight = "false";
			var__main_honyaku = "5CE45AC8";
			var__main_regkey = "Software\\ZalroVia\\Keigai";
			// Fixed sizes: `data` holds one two-column row, `objfile` has 2 slots, `loc` has 50
			// and `pc` has 10. The empty arrays start with length zero.
			var__main_data = new string[2];
			var__main_loc = new string[50];
			var__main_objfile = new string[2];
			var__main_dis = new string[]{};
			var__main_controls = new string[]{};
			var__main_pc = new string[10];
			var__main_buffer = new byte[]{};
			return "";
			}
		/// <summary>
		/// Refills `lv2` with a fixed table of units and constants and then sets the switch menus
		/// so that only the views not currently shown stay enabled. Each row is written into the
		/// same two-slot `var__main_data` buffer before `AddRow`.
		/// </summary>
		private string __main_showunitsdata()
			{
			try {
			__main_labdetails.Text = " Units";
			// Removing all rows first means calling this again replaces the table instead of
			// appending a second copy.
			__main_lv2.RemoveAllRows();
			((string[])var__main_data)[0] = "1 Year";
			((string[])var__main_data)[1] = "365.25d = 31557600s";
			// Slot 0 is the label and slot 1 the value. Both slots are overwritten before every
			// `AddRow`, so the buffer always holds the current row.
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Astronomical unit (AU)";
			((string[])var__main_data)[1] = ((var__main_au == "" ? 0 : System.Convert.ToDouble(var__main_au,cul)).ToString("n3",cul) +
				" km");
			// The AU uses "n3": three decimals with `cul`'s group separators, so 149597870.691
			// shows as "149,597,870.691 km" when the separator is a comma.
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Light-year";
			((string[])var__main_data)[1] = "0.306607 parsec";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "";
			((string[])var__main_data)[1] = "63,242.18 AU";
			// An empty label marks a second value for the entry above, here light-years also given
			// in AU.
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Speed of light";
			((string[])var__main_data)[1] = "299,792.458 km/s";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Earth radius (eqt)";
			((string[])var__main_data)[1] = "6,378.137 km";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Earth mass";
			((string[])var__main_data)[1] = "5.9742e+27g";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Jupiter mass";
			((string[])var__main_data)[1] = var__main_m_jup + "g";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Jupiter radius (eqt)";
			((string[])var__main_data)[1] = var__main_r_jup + "km";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Sun mass";
			((string[])var__main_data)[1] = var__main_m_sun + "g";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Sun radius (eqt)";
			((string[])var__main_data)[1] = ((var__main_r_sol == "" ? 0 : System.Convert.ToDouble(var__main_r_sol,cul)).ToString("n0",cul) +
				"km");
			// "n0" rounds to a whole number with group separators, so 695500 shows as "695,500km".
			// The next row repeats the radius in AU.
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "";
			((string[])var__main_data)[1] = var__main_r_sol_au + " AU";
			__main_lv2.AddRow((string[])var__main_data);
			((string[])var__main_data)[0] = "Gravitation constant";
			((string[])var__main_data)[1] = var__main_gg + "cm³/g/s²";
			__main_lv2.AddRow((string[])var__main_data);
			// Units are now on screen, so their menu item is disabled and the star and planet
			// views are offered instead.
			__main_mnuswitchstar.Enabled = true;
			__main_mnuswitchplanet.Enabled = true;
			__main_mnuswitchunits.Enabled = false;
			return "";
			 } 
			catch (System.Exception e) 
				{ 
				ShowError(e,"__main_showunitsdata");
				return "";
				}
			}
		/// <summary>
		/// Sets every listed kind of control on the "main" module to Tahoma through `__main_flb`
		/// and then shrinks its font by half a point. For example, a 9-point label ends at 8.5
		/// points, with the same name and style as read back after the font change. Control types
		/// that are not listed, such as timers, are skipped.
		/// </summary>
		private string __main_changefont()
			{
			string index;
			string name;
			try {
			// Fetches the names of all controls on "main". If there are none, the bound below is
			// -1 and the loop body never runs.
			var__main_controls = Other.GetControls("main","");
			index = "0";
			// The upper bound is read once, before the loop; index carries the counter as a string for
			// the lookups.
			for (double last = (((System.Array)var__main_controls).GetLength(0) - 1),counter = (index == "" ? 0 : System.Convert.ToDouble(index,cul));counter <= last;counter += 1)
				{
				// The type name returned for each control picks the branch. A null name is passed
				// on as "".
				switch (Other.ControlType("main",(name = ((string[])var__main_controls)[
					(int)((index == "" ? 0 : System.Convert.ToDouble(index,cul)))]) == null ? "" : name))
					{
					case "Form":
					case "MenuItems":
					case "ListBox":
					case "NumUpDown":
					case "Button":
					case "TextBox":
					case "Label":
					case "ComboBox":
					case "RadioBtn":
					case "Table":
					case "ImageButton":
					case "CheckBox":
						// The font name is changed first, so the half-point reduction below reads
						// the font as it is after that call. The reduction is applied once per
						// pass, so calling the sub again shrinks fonts further.
						__main_flb.ChangeFont(CEnhancedObject.GetControlStringOrRef("main",name == null ? "" : name),"Tahoma");
						((System.Windows.Forms.Control)htControls["_" + Other.FixRuntimeControlName(name == null ? "" : name,"main").ToLower(cul)]).Font = new System.Drawing.Font(((System.Windows.Forms.Control)htControls["_" + Other.FixRuntimeControlName(name == null ? "" : name,"main").ToLower(cul)]).Font.Name,(float)((((System.Windows.Forms.Control)htControls["_" + Other.FixRuntimeControlName(name == null ? "" : name,"main").ToLower(cul)]).Font.Size - .5)),((System.Windows.Forms.Control)htControls["_" + Other.FixRuntimeControlName(name == null ? "" : name,"main").ToLower(cul)]).Font.Style);
						break;
					}
				// `index` advances by one alongside `counter`, so each pass reads the next name in
				// the array.
				index = ((index == "" ? 0 : System.Convert.ToDouble(index,cul)) + 1).ToString(cul);
				}
			return "";
			 } 
			catch (System.Exception e) 
				{ 
				ShowError(e,"__main_changefont");
				return "";
				}
			}
		/// <summary>
		/// Formats a count of minutes given as text into "HHhMMmSSs". For example, "125.5" gives
		/// hours = floor(125.5/60) = 2, minutes = (2.0917 − 2) × 60 = 5.5 and seconds = 0.5 × 60 =
		/// 30, so the result is "02h05m30s". An empty input reads as zero and gives "00h00m00s".
		/// </summary>
		private string __main_min2time(string var__main_x)
			{
			string hours;
			string minutes;
			string seconds;
			try {
			// `Floor` rounds down, so for a negative input such as -30 the hours become -1 and the
			// minutes +30.
			hours = System.Math.Floor(((var__main_x == "" ? 0 : System.Convert.ToDouble(var__main_x,cul)) / 60D)).ToString(cul);
			// The remainder after whole hours is turned back into minutes. It may keep a fraction,
			// which the next line turns into seconds.
			minutes = ((((var__main_x == "" ? 0 : System.Convert.ToDouble(var__main_x,cul)) / 60D) - (hours == "" ? 0 : System.Convert.ToDouble(hours,cul))) * 60).ToString(cul);
			// Only the fractional part of the minutes is used for the seconds. The casts below
			// truncate each part rather than rounding it.
			seconds = (((minutes == "" ? 0 : System.Convert.ToDouble(minutes,cul)) - System.Math.Floor((minutes == "" ? 0 : System.Convert.ToDouble(minutes,cul)))) * 60).ToString(cul);
			// Each "d2" part pads to two digits. Hours of 100 or more simply print more digits.
			return (((int)(hours == "" ? 0 : System.Convert.ToDouble(hours,cul))).ToString("d2",cul) +
				"h" + ((int)(minutes == "" ? 0 : System.Convert.ToDouble(minutes,cul))).ToString("d2",cul) + "m" +
				((int)(seconds == "" ? 0 : System.Convert.ToDouble(seconds,cul))).ToString("d2",cul) +
				"s"); } 
			catch (System.Exception e) 
				{ 
				ShowError(e,"__main_min2time");
				return "";
				}
			}
		/// <summary>
		/// Builds the about text from the platform flag, the planet count and fixed credits, draws
		/// the logo and shows the form. It returns "" as every sub here does.
		/// </summary>
		private string __main_mnuabout_click()
			{
			string text;
			try {
			text = "";
			// The text compares the string "true" with `cPPC`, matching how the constructor stores
			// it.
			if (cPPC == "true")
				{
				text = "Keigai for the Pocket PC\r\n";
				}
			else
				{
				text = "Keigai for the Desktop\r\n";
				}
			// The count shown is `exocount` plus one. For example, "299" gives "Database of 300
			// planets", and an empty value gives 1.
			text += "Database of " + ((var__main_exocount == "" ? 0 : System.Convert.ToDouble(var__main_exocount,cul)) + 1).ToString(cul) + " planets\r\n";
			text += "Version 0.62 Beta (as-is)\r\n\r\n";
			text += "Sam Example\r\n";
			text += "info@keigai-app.example\r\n";
			text += "www.keigai-app.example/pocket/\r\n\r\n";
			text += "Basic4PPC Ver 6.50\r\n";
			// The .NET version is read at run time from the `__main_hard` helper rather than
			// hard-coded.
			text += ".NET Ver " + __main_hard.NetVersion + "\r\n\r\n";
			text += "Exoplanet data courtesy\r\n";
			text += "Extrasolar Planets Encyclopaedia\r\n";
			text += "Oklo Corporation (transitsearch)\r\n\r\n";
			text += "Star images courtesy\r\n";
			text += "Digitized Sky Survey\r\n";
			// The logo is drawn stretched from 15,15 to 47,47 on the form's drawing surface,
			// before the form is shown.
			__main_frmabout.drawImage(__main_frmabout.graphics,Other.GetBitmapFromString("keigai.gif"),15,15,47,47);
			// The text is assigned after the logo is drawn and before `show`, so the form appears
			// complete.
			__main_lababout.Text = text;
			__main_frmabout.show();
			return ""; } 
			catch (System.Exception e) 
				{ 
				ShowError(e,"__main_mnuabout_click");
				return "";
				}
			}
		}
}
