/*
 * Handles menu and button events for the star catalogue and computes derived values for the
 * selected star. Star data comes from a CSV-loaded list into shared string fields, and the results
 * are drawn on forms or written into labels and lists. Numbers are kept as strings parsed with the
 * culture cul, and an empty string counts as 0. Selecting a star sets var__main_e, and
 * __main_getdata must then fill the fields that __main_drawimage, __main_physparam and the transit
 * routines read. Every method catches any exception, reports it through ShowError with its own
 * name, and returns an empty string.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using Dbasic.EnhancedControls;
using Dbasic;


namespace Dbasic
{
	public partial class b4p
	{
		/// <summary>Degree to time hh mm s</summary>
		private string __main_degreetimehhmm(string var__main_x)
		{
			try
			{
				string var__main_h = "";
				string var__main_m = "";
				string var__main_ss = "";
				string var__main_rt = "";
				string var__main_s_hhmm = "";
				// The input is scaled by var__main_rad and divided by 15, giving a value in hours.
				var__main_rt = (((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)) * ((var__main_rad == "") ? 0 : double.Parse(var__main_rad, cul)) / 15).ToString(cul);
				// The whole hours are kept only so that their fraction can be split off. The
				// returned text holds only minutes and seconds.
				var__main_h = Math.Floor(((var__main_rt == "") ? 0 : double.Parse(var__main_rt, cul))).ToString(cul);
				// Worked example: rt = 2.5 gives h = 2 and m = 0.5 * 59.9999 = 29.99995. The
				// fraction 0.99995 * 59.9999 then gives ss of about 59.997, so the result is
				// "29m59s".
				var__main_m = ((((var__main_rt == "") ? 0 : double.Parse(var__main_rt, cul)) - ((var__main_h == "") ? 0 : double.Parse(var__main_h, cul))) * 59.9999).ToString(cul);
				var__main_ss = (((((var__main_m == "") ? 0 : double.Parse(var__main_m, cul)) - Math.Floor(((var__main_m == "") ? 0 : double.Parse(var__main_m, cul)))) * 59.9999)).ToString(cul);
				// Minutes and seconds are truncated, not rounded, and padded to two digits, e.g. 7.9
				// shows as 07.
				var__main_s_hhmm = ((int)((var__main_m == "") ? 0 : double.Parse(var__main_m, cul))).ToString("d2", cul) + "m" + ((int)((var__main_ss == "") ? 0 : double.Parse(var__main_ss, cul))).ToString("d2", cul) + "s";
				return var__main_s_hhmm;
			}
			catch(Exception err)
			{
				// A parse failure, such as non-numeric input, ends here and returns an empty
				// string rather than a time.
				ShowError(err, "__main_degreetimehhmm"); return "";
			}
		}
		/// <summary>This Function make important registry entries</summary>
		private string __main_registerpath()
		{
			try
			{
				// Selects the registry root by its numeric handle before the subkey is created.
				// The later calls work relative to this root.
				__main_reg.RootKey(0x80000001);
				__main_reg.CreateSubKey("", var__main_regkey);
				// Stores the executable path under the value name "Path", built from the program
				// directory b4pdir.
				__main_reg.SetStringValue(var__main_regkey, "Path", b4pdir + "\\keigai.exe");
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_registerpath"); return "";
			}
		}
		/// <summary>Draw star image</summary>
		private string __main_drawimage()
		{
			try
			{
				__main_frmexo.line(__main_frmexo.graphics, 0, 0, 240, 270, Color.FromArgb(-16777216), true, true); // Cleans the screen
				// The picture file name is read from the "Image" column of row var__main_e in the
				// images folder. The row must already be selected and its data loaded.
				__main_frmexo.drawImage(__main_frmexo.graphics, Other.GetBitmapFromString("images\\" + __main_lv1.Cellget("Image", (int)((var__main_e == "") ? 0 : double.Parse(var__main_e, cul)))), 0, 20, 240, 202);
				// The name and constellation come from fields filled by __main_getdata, so that
				// method must run before this one.
				__main_frmexo.drawString(__main_frmexo.graphics, var__main_p_n + " (" + var__main_s_c + ")", 9f, 5, 23, 400, 400, Color.FromArgb(-10496));
				__main_frmexo.drawString(__main_frmexo.graphics, "d = " + var__main_s_d + " ly", 8f, 5, 205, 400, 400, Color.FromArgb(-1));
				__main_frmexo.drawString(__main_frmexo.graphics, "m = " + var__main_p_m + " Mj", 8f, 5, 218, 400, 400, Color.FromArgb(-1));
				__main_frmexo.drawString(__main_frmexo.graphics, "p = " + var__main_p_p + " d", 8f, 5, 231, 400, 400, Color.FromArgb(-1));
				__main_frmexo.drawString(__main_frmexo.graphics, "a = " + var__main_p_a + " AU", 8f, 120, 205, 400, 400, Color.FromArgb(-1));
				__main_frmexo.drawString(__main_frmexo.graphics, "e = " + var__main_p_e , 8f, 120, 218, 400, 400, Color.FromArgb(-1));
				__main_frmexo.drawString(__main_frmexo.graphics, "v = " + var__main_p_v + " m/s", 8f, 120, 231, 400, 400, Color.FromArgb(-1));
				// 6.8 arcminutes is 6.8 / 60 = 0.11333 degrees. That angle times the distance,
				// divided by var__main_rad, is rounded by __main_roundvalue and shown as the field
				// width in light years.
				__main_frmexo.drawString(__main_frmexo.graphics, "Width 6.8' (" + __main_roundvalue(((0.11333333333333333 * ((var__main_s_d == "") ? 0 : double.Parse(var__main_s_d, cul)))/((var__main_rad == "") ? 0 : double.Parse(var__main_rad, cul))).ToString(cul)) + " ly in star distance)", 8f, 40, 180, 400, 400, Color.FromArgb(-1));
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_drawimage"); return "";
			}
		}
		/// <summary>Change between stars</summary>
		private string __main_mnuswitchstar_click()
		{
			try
			{
				__main_showstardata();
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnuswitchstar_click"); return "";
			}
		}
		/// <summary>Save GSky overlay</summary>
		private string __main_mnusavegskyoverlay_click()
		{
			try
			{
				__main_generategsky("1");
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnusavegskyoverlay_click"); return "";
			}
		}
		/// <summary>Exit app</summary>
		private string __main_mnuexit_click()
		{
			try
			{
				// If the main form exists, closing it ends the program through the form. Otherwise
				// CloseProgram is called directly.
				if(mainForm != null)
				{
					mainForm.Close();
				}
				else
				{
					CloseProgram();
				}
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnuexit_click"); return "";
			}
		}
		/// <summary>Calc time of next transit</summary>
		private string __main_caltransitephem(string var__main_h0, string var__main_x)
		{
			try
			{
				string var__main_s_et = "";
				string var__main_s_timef = "";
				string var__main_sj0 = "";
				// Ticks are 100 ns units, so dividing by 8.64e11 gives days. The added constant
				// moves that count onto the day scale that h0 and var__main_jd use, and
				// subtracting var__main_deltat adjusts the clock reading.
				var__main_jd = (DateTime.Now.Ticks/8.64e11 + 1721425.5 - ((var__main_deltat == "") ? 0 : double.Parse(var__main_deltat, cul))).ToString(cul);
				// This is the first epoch h0 + k * x after the current time. Example: h0 = 100, x
				// = 3 and jd = 110 give floor(10 / 3) = 3, so 100 + 9 + 3 = 112.
				var__main_sj0 = (((var__main_h0 == "") ? 0 : double.Parse(var__main_h0, cul)) + Math.Floor(((((var__main_jd == "") ? 0 : double.Parse(var__main_jd, cul)) - ((var__main_h0 == "") ? 0 : double.Parse(var__main_h0, cul)))/((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)))) * ((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)) + ((var__main_x == "") ? 0 : double.Parse(var__main_x, cul))).ToString(cul);
				// var__main_jd is overwritten with the transit epoch before __main_sunposition
				// runs. Anything that routine derives from var__main_jd therefore refers to the
				// transit, not to now.
				var__main_jd = var__main_sj0;
				__main_sunposition();
				var__main_s_et = __main_jddatetime(var__main_sj0, "1") + " Heliocentric UT\r\n";
				// The value returned by __main_hjd2jd, parsed from a string, is added to the
				// heliocentric epoch to give the geocentric time.
				var__main_s_et = var__main_s_et + __main_jddatetime((((var__main_sj0 == "") ? 0 : double.Parse(var__main_sj0, cul)) + double.Parse(__main_hjd2jd(), cul)).ToString(cul), "1") + " Geocentric UT\r\n";
				// var__main_deltat is added back here, reversing its subtraction at the start, to
				// give the displayed local time.
				var__main_s_timef = (((var__main_sj0 == "") ? 0 : double.Parse(var__main_sj0, cul)) + double.Parse(__main_hjd2jd(), cul) + ((var__main_deltat == "") ? 0 : double.Parse(var__main_deltat, cul))).ToString(cul);
				var__main_s_et = var__main_s_et + __main_jddatetime(var__main_s_timef, "1") + " Local Time\r\n";
				// Distance in light years times 365.25 is the light travel time in days. Dividing
				// by var__main_pe gives how many orbits have passed since the light left the star.
				// The count is shown with group separators.
				var__main_s_et = var__main_s_et + "The " + (((var__main_s_d == "") ? 0 : double.Parse(var__main_s_d, cul)) * 365.25 / ((var__main_pe == "") ? 0 : double.Parse(var__main_pe, cul))).ToString("n0", cul) + "th transit ago.";
				__main_labe.Text = var__main_s_et;
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_caltransitephem"); return "";
			}
		}
		/// <summary>Select star</summary>
		private string __main_mnuselect_click()
		{
			try
			{
				// The selected row index becomes the shared star index. The order matters: getdata
				// reads that row, drawimage uses the loaded fields, and then the list closes.
				var__main_e = __main_lv1.SelectedRow.ToString(cul);
				__main_getdata();
				__main_drawimage();
				__main_frmexolist.close();
				// The menu caption names the newly selected planet, so it must be updated after
				// __main_getdata has set var__main_p_n.
				__main_mnusavegskyplacemark.Text = "Save [" + var__main_p_n + "] for GSky";
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnuselect_click"); return "";
			}
		}
		/// <summary>Make physical calc of a selected star</summary>
		private string __main_physparam()
		{
			try
			{
				string var__main_s_lexp = "";
				// Dividing by 3.2616 converts light years to parsecs. 4.83 is the Sun's absolute
				// magnitude.
				var__main_magsun = (4.83 + 5 * (Math.Log10((var__main_s_d == "")?0:double.Parse(var__main_s_d, cul) / 3.2616) - 1)).ToString(cul);
				// This is apparent magnitude minus 5 log10 of the distance in parsecs, plus 5. At
				// 32.616 ly (10 pc) the absolute magnitude equals the apparent one.
				var__main_s_ab = (((var__main_s_h == "")?0:double.Parse(var__main_s_h, cul)) + 5 * (Math.Log10(1/(((var__main_s_d == "")?0:double.Parse(var__main_s_d, cul)) / 3.2616)) + 1)).ToString(cul); // Absolute magnitude
				var__main_s_lexp = (0.4 * (4.83 - ((var__main_s_ab == "")?0:double.Parse(var__main_s_ab, cul)))).ToString(cul); // Bolometric luminosity
				var__main_s_l = (10 * new DDouble((var__main_s_lexp == "")?0:double.Parse(var__main_s_lexp, cul))).ToString(cul); // in solar units
				var__main_s_tf = ((14.551 - ((var__main_s_b == "")?0:double.Parse(var__main_s_b, cul))) / 3.684).ToString(cul); // Temperature
				var__main_s_tf = (10 * new DDouble((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul))).ToString(cul);
				// Temperatures below 10000 are floored to tens and higher ones to hundreds. For
				// example, 5778 becomes 5770 and 12345 becomes 12300.
				if(((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul)) < 10000)
				{
					var__main_s_tf = (Math.Floor(((((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul)) / 10)))*10).ToString(cul);
				}
				else
				{
					var__main_s_tf = (Math.Floor(((((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul)) / 100)))*100).ToString(cul);
				}
				// The three distances below use the same formula: solar radius in AU times star
				// radius times a temperature term. They differ only in the divisor (373, 300,
				// 273).
				var__main_s_ri = (((var__main_r_sol_au == "")?0:double.Parse(var__main_r_sol_au, cul)) * ((var__main_s_r == "")?0:double.Parse(var__main_s_r, cul)) * (((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul)) / 373 * new DDouble(2))).ToString(cul);
				var__main_s_rm = (((var__main_r_sol_au == "")?0:double.Parse(var__main_r_sol_au, cul)) * ((var__main_s_r == "")?0:double.Parse(var__main_s_r, cul)) * (((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul)) / 300 * new DDouble(2))).ToString(cul);
				var__main_s_ro = (((var__main_r_sol_au == "")?0:double.Parse(var__main_r_sol_au, cul)) * ((var__main_s_r == "")?0:double.Parse(var__main_s_r, cul)) * (((var__main_s_tf == "")?0:double.Parse(var__main_s_tf, cul)) / 273 * new DDouble(2))).ToString(cul); // Snow line distance
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_physparam"); return "";
			}
		}
		/// <summary>Loads the current exoplanets list</summary>
		private string __main_loadexodatabase()
		{
			try
			{
				string var_row = "";
				// Old rows are removed first so that reloading does not append a second copy of
				// the catalogue.
				__main_lv1.RemoveAllRows();
				// The catalogue file name is the first element of var__main_objfile, and the
				// transit file name is the second.
				__main_lv1.LoadCSV(b4pdir + ((string[])var__main_objfile)[0], ',', true, false);
				
				// Static data
				var__main_exocount = (__main_lv1.RowCount - 1).ToString(cul);
				
				// Next transits
				__main_tbltr.dataTable.Clear();
				// AcceptChanges after Clear commits the removal before the new transit rows are
				// loaded.
				__main_tbltr.dataTable.AcceptChanges();
				__main_tbltr.LoadCSV(b4pdir + ((string[])var__main_objfile)[1], ',', false, true);
				__main_cmbtransit.Items.Clear();
				var_row = "0";
				// Loop for combo
				double var_last = __main_tbltr.dataTable.DefaultView.Count - 1;
				double var_i = double.Parse(var_row, cul);
				while (var_i <= var_last)
				{
					__main_cmbtransit.Items.Add((string)__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[4].MappingName, (int)((var_row == "") ? 0 : double.Parse(var_row, cul)), true));
					var_i += 1;
					var_row = var_i.ToString(cul);
				}
				__main_cmbtransit.SelectedIndex = 0;
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_loadexodatabase"); return "";
			}
		}
		/// <summary>Opens the transit calc window</summary>
		private string __main_mnutransits_click()
		{
			try
			{
				// The current star index is kept in var__main_tr before the list is re-sorted.
				var__main_tr = var__main_e;
				__main_frmexotransit.show();
				// DoEvents lets the new window paint before the slower sort and index lookup run.
				Application.DoEvents();
				// Sorting by name reorders the rows, so an index taken before this line may point
				// to a different star afterwards. __main_getnewdbindex runs after the sort.
				__main_lv1.TableSort("Name ASC");
				__main_getnewdbindex();
				__main_frmexotransit.Focus();
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnutransits_click"); return "";
			}
		}
		/// <summary>Opens star list window</summary>
		private string __main_mnulistview_click()
		{
			try
			{
				__main_frmexolist.show();
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnulistview_click"); return "";
			}
		}
		/// <summary>Draw mass distribution</summary>
		private string __main_buttexograph_click()
		{
			try
			{
				__main_labgraph.Text = " Distribution";
				// The form is cleared before the background image is drawn, so an earlier graph
				// does not show through.
				__main_frmexomass.line(__main_frmexomass.graphics, 0, 0, 240, 270, Color.FromArgb(-16777216), true, true);
				__main_frmexomass.drawImage(__main_frmexomass.graphics, Other.GetBitmapFromString(b4pdir + "\\keck.jpg"), 0, 20, 240, 164);
				__main_frmexomass.show();
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_buttexograph_click"); return "";
			}
		}
		/// <summary>Draw transit</summary>
		private string __main_butttraddsun_click()
		{
			try
			{
				// The first line flips the flag. The overlay is then cleared when the sun has just
				// been switched off and drawn when it has been switched on.
				var__main_sunadded = (var__main_sunadded.ToLower(cul) == "true" == false).ToString(cul).ToLower(cul);
				if(var__main_sunadded.ToLower(cul) != "true")
				{
					// Only the foreground layer is filled with transColor, so the drawing
					// underneath stays visible.
					__main_frmtransitview.line(__main_frmtransitview.foreGraphics, 0, 0, 240, 270, transColor, true, true);
				}
				else
				{
					__main_frmtransitview.circle(__main_frmtransitview.foreGraphics, 119, 129, 50, Color.FromArgb(-8093052), false);
					__main_frmtransitview.drawString(__main_frmtransitview.foreGraphics, "Sun", 8f, 160, 85, 400, 400, Color.FromArgb(-8093052));
				}
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_butttraddsun_click"); return "";
			}
		}
		/// <summary>Get exo data</summary>
		private string __main_getdata()
		{
			try
			{
				// Every field below reads row var__main_e, looking up the column by its header
				// text. A column header that is renamed in the CSV would break the matching
				// lookup.
				var__main_p_n = __main_lv1.Cellget("Name", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_p_m = __main_lv1.Cellget("M [jup]", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_p_e = __main_lv1.Cellget("Ecc", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_p_a = __main_lv1.Cellget("SMA [AU]", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_p_p = __main_lv1.Cellget("Period [d]", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_d = __main_lv1.Cellget("Dist [ly]", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				// The star name is the planet name without its last character. For example, "51
				// Peg b" becomes "51 Peg " with the trailing space kept.
				var__main_s_n = Other.SubString(var__main_p_n, 0, var__main_p_n.Length - 1);
				var__main_s_m = __main_lv1.Cellget("M [sun]", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_h = __main_lv1.Cellget("Mag", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_b = __main_lv1.Cellget("B-V", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_ra = __main_lv1.Cellget("RA", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_de = __main_lv1.Cellget("Dec", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_sp = __main_lv1.Cellget("Spectral", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_c = __main_lv1.Cellget("Const", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_pl = __main_lv1.Cellget("Planets", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_img = __main_lv1.Cellget("Image", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_r = __main_lv1.Cellget("Rsun", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_c1 = __main_lv1.Cellget("Catalog 1", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_c2 = __main_lv1.Cellget("Catalog 2", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				var__main_s_c3 = __main_lv1.Cellget("Catalog 3", (int)((var__main_e == "")?0:double.Parse(var__main_e, cul)));
				// A radius of "-" in the catalogue means none is given, so
				// __main_computestarradius is called to fill it in instead.
				if (LCompareEqual(var__main_s_r, "-")) 
				{
					__main_computestarradius();
				}
				// The velocity needs the planet mass, star mass, period and eccentricity already
				// read above. It is rounded to one decimal place.
				var__main_p_v = Math.Round(double.Parse(__main_doppler(var__main_p_m, var__main_s_m, var__main_p_p, var__main_p_e), cul),1).ToString(cul);
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_getdata"); return "";
			}
		}
		/// <summary>Minimize</summary>
		private string __main_mnuminimize_click()
		{
			try
			{
				__main_hard.ShowTodayScreen();
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_mnuminimize_click"); return "";
			}
		}
		/// <summary>Calc time of next transit list</summary>
		private string __main_caltransitephemlist(string var__main_h0, string var__main_x)
		{
			try
			{
				string var__main_s_et = "";
				string var__main_s_timef = "";
				string var__main_sj00 = "";
				string var__main_sj01 = "";
				string var__main_s_ki = "";
				// The list is cleared, and DoEvents lets the emptied list repaint before the
				// calculation loop starts.
				__main_lstb.Items.Clear();
				Application.DoEvents();
				var__main_jd = (DateTime.Now.Ticks/8.64e11 + 1721425.5 - ((var__main_deltat == "") ? 0 : double.Parse(var__main_deltat, cul))).ToString(cul);
				// The start is the last epoch at or before now, minus 7 periods. The end on the
				// next line is that epoch plus 7 periods. Example: h0 = 100, x = 3 and jd = 110
				// give a base of 109, so the range runs from 88 to 130.
				var__main_sj00 = (((var__main_h0 == "") ? 0 : double.Parse(var__main_h0, cul)) + Math.Floor(((((var__main_jd == "") ? 0 : double.Parse(var__main_jd, cul)) - ((var__main_h0 == "") ? 0 : double.Parse(var__main_h0, cul)))/((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)))) * ((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)) - ((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)) * 7).ToString(cul);
				var__main_sj01 = (((var__main_h0 == "") ? 0 : double.Parse(var__main_h0, cul)) + Math.Floor(((((var__main_jd == "") ? 0 : double.Parse(var__main_jd, cul)) - ((var__main_h0 == "") ? 0 : double.Parse(var__main_h0, cul)))/((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)))) * ((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)) + ((var__main_x == "") ? 0 : double.Parse(var__main_x, cul)) * 7).ToString(cul);
				var__main_s_ki = var__main_sj00;
				double var_step = (var__main_x == "") ? 0 : double.Parse(var__main_x, cul);
				double var_end = (var__main_sj01 == "") ? 0 : double.Parse(var__main_sj01, cul);
				double var_ki = double.Parse(var__main_s_ki, cul);
				// The comparison direction follows the sign of the step, so a negative period
				// would count down. With a positive period and both ends inclusive, this produces
				// 15 entries.
				while (var_step > 0 ? var_ki <= var_end : var_ki >= var_end)
				{
					Application.DoEvents();
					// var__main_jd is set to each epoch before __main_sunposition, just as in
					// __main_caltransitephem, so the __main_hjd2jd offset is worked out per
					// transit.
					var__main_jd =  var__main_s_ki;
					__main_sunposition();
					var__main_s_timef = (((var__main_s_ki == "") ? 0 : double.Parse(var__main_s_ki, cul)) + double.Parse(__main_hjd2jd(), cul) + ((var__main_deltat == "") ? 0 : double.Parse(var__main_deltat, cul))).ToString(cul);
					var__main_s_et = __main_jddatetime(var__main_s_timef, "1") + " LT    "; // List of transits, adding local time
					// Subtracting the same constant used when reading the clock turns the local
					// time back into a day count from 0001-01-01 before it is passed to
					// __main_addaltitude.
					var__main_s_et = var__main_s_et + __main_addaltitude((((var__main_s_timef == "") ? 0 : double.Parse(var__main_s_timef, cul)) - 1721425.5).ToString(cul));
					__main_lstb.Items.Add(var__main_s_et);
					var_ki += var_step;
					var__main_s_ki = var_ki.ToString(cul);
				}
				return "";
			}
			catch(Exception err)
			{
				ShowError(err, "__main_caltransitephemlist"); return "";
			}
		}
	}
}
