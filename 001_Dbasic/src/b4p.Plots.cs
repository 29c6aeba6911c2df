/*
 * Helper and event methods of the b4p form: converting a Julian day number into calendar text,
 * drawing a star beside the Sun, defining list columns, drawing a histogram of one list column,
 * computing an angle from coordinates, checking a registration key and pulling text out of XML.
 * Numbers are kept as strings formatted with cul and turned back into doubles by ToNumber before
 * each calculation. The methods share state through fields such as var__main_rv_s, var__main_s_r,
 * var__main_p_e and var__main_dis. The aphelion button sets var__main_rv_s and then calls
 * __main_drawview, and __main_plotmass reads cells by the column names that __main_setlistcolumns
 * creates. Every method catches its exceptions, reports them through ShowError and returns "".
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Dbasic
{
	public partial class b4p
	{
		/// <summary>
		/// An empty string counts as 0, so unset string fields can go straight into arithmetic;
		/// other text goes to double.Parse with cul, and any parse exception reaches the caller's
		/// catch block.
		/// </summary>
		private static double ToNumber(string var__main_value)
		{
			return var__main_value == "" ? 0d : double.Parse(var__main_value, cul);
		}

		/// <summary>
		/// Builds date text from the day number by floors and offsets, e.g. jdt 2451545.0 gives d1
		/// 2451545 with fraction 0.5, i 15, n 2451558, d2 2453082, xxx 6715, luu 2452653, mon 14,
		/// so month 1, year 2000, day 1 and 12 hours, and mode "1" returns "2000/01/01 " followed
		/// by __main_hours2hhmm of 12.
		/// </summary>
		private string __main_jddatetime(string var__main_jdt,string var__main_modus)
		{
			string functionReturnValue = "";
			
			string var__main_i = "";
			string var__main_n = "";
			string var__main_d1 = "";
			string var__main_d2 = "";
			string var__main_d3 = "";
			string var__main_r = "";
			string var__main_s = "";
			string var__main_m = "";
			string var__main_mon = "";
			string var__main_luu = "";
			string var__main_fraction = "";
			string var__main_xxx = "";
			try
			{
				// Adding 0.5 before taking the floor splits the value into a whole day d1 and a
				// day fraction that is carried into the day of month.
				var__main_d3 = (ToNumber(var__main_jdt) +  0.5).ToString(cul);
				var__main_d1 = Math.Floor(ToNumber(var__main_d3)).ToString(cul);
				var__main_fraction = (ToNumber(var__main_d3) - ToNumber(var__main_d1)).ToString(cul);
				// The i correction is applied only from this day number up; below it n is d1
				// unchanged, and the two opposite tests always leave n set.
				if (ToNumber(var__main_d1) >=  2299161)
				{
					var__main_i = Math.Floor((ToNumber(var__main_d1) - 1867216.25) / 36524.25).ToString(cul);
					var__main_n = (ToNumber(var__main_d1) +  1 + ToNumber(var__main_i) - Math.Floor(ToNumber(var__main_i) / 4)).ToString(cul);
				}
				if (ToNumber(var__main_d1) <  2299161)
				{
					var__main_n = var__main_d1;
				}
				var__main_d2 = (ToNumber(var__main_n) +  1524).ToString(cul);
				var__main_xxx = Math.Floor((ToNumber(var__main_d2) - 122.1) / 365.25).ToString(cul);
				var__main_luu = Math.Floor(365.25 * ToNumber(var__main_xxx)).ToString(cul);
				var__main_mon = Math.Floor((ToNumber(var__main_d2) - ToNumber(var__main_luu)) / 30.6001).ToString(cul);
				// m is the day of the month plus its fraction, e.g. 1.5 for day 1 and a half.
				var__main_m = (ToNumber(var__main_d2) - ToNumber(var__main_luu) - Math.Floor(30.6001 * ToNumber(var__main_mon)) + ToNumber(var__main_fraction)).ToString(cul);
				// A mon of 14 or more maps to months 1 and 2 and takes the year from the next
				// offset, so both the month and the year depend on this one split.
				if (ToNumber(var__main_mon) <=  13)
				{
					var__main_n = (ToNumber(var__main_mon) -  1).ToString(cul);
					var__main_r = (ToNumber(var__main_xxx) -  4716).ToString(cul);
				}
				if (ToNumber(var__main_mon) >  13)
				{
					var__main_n = (ToNumber(var__main_mon) -  13).ToString(cul);
					var__main_r = (ToNumber(var__main_xxx) -  4715).ToString(cul);
				}
				var__main_s = Math.Floor(ToNumber(var__main_m)).ToString(cul);
				// The leftover fraction of the day is turned into hours for __main_hours2hhmm.
				var__main_m = ((ToNumber(var__main_m) -  ToNumber(var__main_s)) *  24).ToString(cul);
				// Mode "1" gives year/month/day and time, "2" gives month/day only, "3" gives the
				// time only, and any other mode returns "".
				switch(var__main_modus)
				{
					case "1":
						functionReturnValue = var__main_r + "/" + ((int)(ToNumber(var__main_n))).ToString("d2", cul) + "/" + ((int)(ToNumber(var__main_s))).ToString("d2", cul) + " " + __main_hours2hhmm(var__main_m);
						break;
					case "2":
						functionReturnValue = ((int)(ToNumber(var__main_n))).ToString("d2", cul) + "/" + ((int)(ToNumber(var__main_s))).ToString("d2", cul);
						break;
					case "3":
						functionReturnValue = __main_hours2hhmm(var__main_m);
						break;
					default:
						break;
				}
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_jddatetime");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}

		private string __main_drawview()
		{
			string functionReturnValue = "";
			string var__main_modus = "";
			string var__main_straal = "";
			string var__main_radius = "";
			try
			{
				// straal scales the view from the FOV control: a value of 1 gives 120 / 60 = 2.
				var__main_straal = (120.0 / ((double)__main_numexofov.Value * 60)).ToString(cul);
				var__main_modus = (15.9938D * ToNumber(var__main_s_r) / ToNumber(var__main_rv_s)).ToString(cul);
				// Drawn radius in pixels, e.g. FOV 1, s_r 1 and rv_s 1 give modus 15.9938 and
				// radius 1 + 2 × 15.9938 ≈ 33, so the image spans (87,107) to (152,172) around
				// (120,140).
				var__main_radius = (1 + ToNumber(var__main_straal) * ToNumber(var__main_modus)).ToString(cul);
				// The area is refilled first so that the previous view is cleared before anything
				// is drawn again.
				__main_frmview.line(__main_frmview.graphics,0,20,240,270,Color.FromArgb(-16777216), true, true);
				__main_labplview.Text = " View from " + var__main_p_n;
				// The image file is picked by the first character of var__main_s_sp.
				__main_frmview.drawImage(__main_frmview.graphics,Other.GetBitmapFromString("star-" + Other.SubString(var__main_s_sp, 0, 1) + ".jpg"), (int) (120.0D - ToNumber(var__main_radius)), (int) (140.0D - ToNumber(var__main_radius)), (int) (120.0D + ToNumber(var__main_radius)), (int) (140.0D + ToNumber(var__main_radius)));
				//Drawing the Sun centered at (195,45):
				__main_frmview.circle(__main_frmview.graphics,195, 45, (int) (1 + ToNumber(var__main_straal) * 15.9938D / ToNumber(var__main_rv_s)), Color.FromArgb(-10496), true);
				__main_frmview.drawString(__main_frmview.graphics,"Sun in " + Math.Round(ToNumber(var__main_rv_s), 3).ToString(cul) + "AU", 8.0D, 160, 25, 400, 400, Color.FromArgb(-1));
				__main_frmview.drawString(__main_frmview.graphics,"Radius: " + Math.Round(ToNumber(var__main_s_r), 2).ToString(cul) + "xSun", 8.0D, 5, 25, 400, 400, Color.FromArgb(-1));
				__main_frmview.drawString(__main_frmview.graphics,"Size: " + Math.Round(ToNumber(var__main_modus), 2).ToString(cul) + "'", 8.0D, 5, 37, 400, 400, Color.FromArgb(-1));
				__main_frmview.drawString(__main_frmview.graphics,"Dist: " + Math.Round(ToNumber(var__main_rv_s), 3).ToString(cul) + "AU", 8.0D, 5, 49, 400, 400, Color.FromArgb(-1));
				__main_frmview.drawString(__main_frmview.graphics,"Ecc: " + Math.Round(ToNumber(var__main_p_e), 4).ToString(cul), 8.0D, 5, 61, 400, 400, Color.FromArgb(-1));
				// Width label: the FOV value times rv_s divided by var__main_rad, rounded to four
				// places.
				__main_labauwide.Text = Math.Round((double)__main_numexofov.Value * ToNumber(var__main_rv_s) / ToNumber(var__main_rad), 4).ToString(cul) + "AU";
				__main_labfov.Text = "FOV [\u00B0]";
				// Both distance buttons are disabled when var__main_p_e compares equal to "0".
				if (LCompareEqual(var__main_p_e,"0"))
				{
					__main_buttexoperi.Enabled = false;
					__main_buttexoaphe.Enabled = false;
				}
				else
				{
					__main_buttexoperi.Enabled = true;
					__main_buttexoaphe.Enabled = true;
				}
				functionReturnValue = "";
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_drawview");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}

		/// <summary>
		/// Moves the label, sets the distance to the orbit's far point a × (1 + e), e.g. a 1 and e
		/// 0.2 give 1.2, then redraws using the new var__main_rv_s.
		/// </summary>
		private string __main_buttexoaphe_click()
		{
			string functionReturnValue = "";
			try
			{
				__main_labwhich.Left = 160;
				var__main_rv_s = (ToNumber(var__main_p_a) * (1 + ToNumber(var__main_p_e))).ToString(cul);
				__main_drawview();
				functionReturnValue = "";
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_buttexoaphe_click");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}

		/// <summary>
		/// Defines the nineteen columns of __main_lv1. The last five have width 0, so they hold
		/// data without showing. __main_plotmass finds cells by these column names.
		/// </summary>
		private string __main_setlistcolumns()
		{
			try
			{
				__main_lv1.AddColumn("Name", 85, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Const", 40, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("RA", 90, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Dec", 90, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Dist [ly]", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("Mag", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("Spectral", 50, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("B-V", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("M [sun]", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("M [jup]", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("Period [d]", 60, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("SMA [AU]", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("Ecc", 50, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("Planets", 30, 1, true, __main_coltype.NText);
				__main_lv1.AddColumn("Catalog 1", 0, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Catalog 2", 0, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Catalog 3", 0, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Image", 0, 0, true, __main_coltype.NText);
				__main_lv1.AddColumn("Rsun", 0, 0, true, __main_coltype.NText);
				return "";
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_setlistcolumns");
				return "";
			}
		}

		private string __main_plotmass(string var__main_col,string var__main_top,string var__main_unit,string var__main_scale,string var__main_farbe)
		{
			string functionReturnValue = "";
			
			string var__main_i = "";
			string var__main_d = "";
			string var__main_u = "";
			string var__main_vx = "";
			string var__main_l = "";
			string var__main_yy = "";
			string var__main_ja = "";
			string var__main_dy = "";
			string var__main_bar = "";
			try
			{
				// The black fill and the background image have to be drawn before the bars, or
				// they would cover them.
				__main_frmexomass.line(__main_frmexomass.graphics,0,0,240,270,Color.FromArgb(-16777216), true, true);
				__main_frmexomass.drawImage(__main_frmexomass.graphics,Other.GetBitmapFromString( b4pdir + "\\keck.jpg"), 0, 20, 240, 164);
				__main_labgraph.Text = var__main_top;
				System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
				// The shared histogram field is reset each call: slots 1–13 count values by whole
				// units and slot 14 counts values of 13 or more, while slot 0 is not drawn.
				var__main_dis = new string[15];
				// l counts rows for the average; it starts at exocount + 1 because the loop covers
				// rows 0 to exocount inclusive.
				var__main_l = (ToNumber(var__main_exocount) +  1).ToString(cul);
				for (var__main_i = "0"; double.Parse(var__main_i, cul) <= ToNumber(var__main_exocount); var__main_i = (double.Parse(var__main_i, cul)+1).ToString(cul))
				{
					var__main_d = __main_lv1.Cellget(var__main_col, (int) (ToNumber(var__main_i)));
					// A "-" cell is read as 0 and removed from the average's row count, but it is
					// still added into the bins.
					if (LCompareEqual(var__main_d,"-"))
					{
						var__main_d = "0";
						var__main_l = (ToNumber(var__main_l) -  1).ToString(cul);
					}
					if (LCompareEqual(var__main_col, "Period [d]"))
					{
						// Periods are turned from days into years before binning, e.g. 730.5 days
						// gives 2.
						var__main_d = (ToNumber(var__main_d) / 365.25).ToString(cul);
					}
					// Bin index is the floor plus one, e.g. 2.7 goes into slot 3 and 0.4 into slot
					// 1.
					var__main_ja = (Math.Floor(ToNumber(var__main_d)) + 1).ToString(cul);
					var__main_yy = (ToNumber(var__main_yy) + ToNumber(var__main_d)).ToString(cul);
					if (ToNumber(var__main_d) >=  13)
					{
						// Slots start as null, and ?? "" makes ToNumber read them as 0 on the
						// first increment.
						var__main_dy = ((string[]) var__main_dis)[14];
						((string[]) var__main_dis)[14] = (ToNumber(var__main_dy ?? "") +  1).ToString(cul);
					}
					else
					{
						//index vector
						var__main_dy = ((string[]) var__main_dis)[(int) (ToNumber(var__main_ja))];
						((string[]) var__main_dis)[(int) (ToNumber(var__main_ja))] = (ToNumber(var__main_dy ?? "") +  1).ToString(cul);
					}
				}
				System.Windows.Forms.Cursor.Current = Cursors.Default;
				//Axes Line (Horizontal)
				__main_frmexomass.line(__main_frmexomass.graphics,10, 220, 235, 220, Color.FromArgb(-1), false, false);
				var__main_vx = "15";
				var__main_u = var__main_scale;
				// Draws bins 1–13: a tick at x = 12 + 15i, a bar from x = 15i to 15i + 10 whose
				// height is count × scale, the count above the bar and i below the axis.
				for (var__main_i = "1"; double.Parse(var__main_i, cul) <= 13; var__main_i = (double.Parse(var__main_i, cul)+1).ToString(cul))
				{
					var__main_bar = ((string[]) var__main_dis)[(int) (ToNumber(var__main_i))] ?? "";
					__main_frmexomass.line(__main_frmexomass.graphics,(int) (12.0D + ToNumber(var__main_i) * 15.0D), 220, (int) (12.0D + ToNumber(var__main_i) * ToNumber(var__main_vx)), 223, Color.FromArgb(-1), false, false);
					__main_frmexomass.line(__main_frmexomass.graphics,(int) (ToNumber(var__main_i) * 15.0D), 219, (int) (ToNumber(var__main_i) * ToNumber(var__main_vx) + 10.0D), (int) (219.0D - ToNumber(var__main_bar) * ToNumber(var__main_u)), Color.FromArgb((int) (ToNumber(var__main_farbe))), true, true);
					__main_frmexomass.drawString(__main_frmexomass.graphics,var__main_bar, 8.0D, (int) (2.0D + ToNumber(var__main_i) * ToNumber(var__main_vx) - 1.5D * var__main_bar.Length), (int) (219.0D - (ToNumber(var__main_bar) * ToNumber(var__main_u) + 15.0D)), 400, 400, Color.FromArgb(-10496));
					__main_frmexomass.drawString(__main_frmexomass.graphics, var__main_i, 8.0D, (int) (10.0D + ToNumber(var__main_i) * ToNumber(var__main_vx) - 1.5 * var__main_i.Length), 225, 400, 400, Color.FromArgb(-1));
				}
				// The average is the sum over the counted rows, shown to one decimal place with
				// the unit.
				__main_frmexomass.drawString(__main_frmexomass.graphics,"Average: " + (ToNumber(var__main_yy) / ToNumber(var__main_l)).ToString("f1", cul) + var__main_unit, 9.0D, 5, 25, 400, 400, Color.FromArgb(-1));
				__main_frmexomass.drawString(__main_frmexomass.graphics,var__main_unit, 8.0D, 217, 225, 400, 400, Color.FromArgb(-1));
				// The overflow slot 14 is drawn separately, at x = 213 to 228, to the right of the
				// numbered bins.
				var__main_bar = ((string[]) var__main_dis)[(14)] ?? "";
				__main_frmexomass.line(__main_frmexomass.graphics,(int) (3.0D + 14.0D * ToNumber(var__main_vx)), 219, (int) (3.0D + 14.0D * ToNumber(var__main_vx) + 15.0D), (int) (219.0D - ToNumber(var__main_bar) * ToNumber(var__main_u)), Color.FromArgb((int) (ToNumber(var__main_farbe))), true, true);
				__main_frmexomass.drawString(__main_frmexomass.graphics,var__main_bar, 8.0D, (int) (14.0D * ToNumber(var__main_vx) + 5.0D), (int) (219.0D - (ToNumber(var__main_bar) * ToNumber(var__main_u) + 15.0D)), 400, 400, Color.FromArgb(-10496));
				functionReturnValue = "";
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_plotmass");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}

		/// <summary>
		/// Returns the arctangent in radians, with sl - ra as the hour term. Math.Atan2 takes the
		/// signs of both terms, so the angle lands in its quadrant, between -π and π.
		/// </summary>
		private string __main_parallacticangle(string var__main_ra,string var__main_de)
		{
			string functionReturnValue = "";
			try
			{
				// var__main_sl and var__main_gb are read from fields, so they must be set before
				// the call, and all angles go to Math.Sin, Math.Cos and Math.Tan as radians.
				functionReturnValue =(Math.Atan2(Math.Sin(ToNumber(var__main_sl) -  ToNumber(var__main_ra)), (Math.Tan(ToNumber(var__main_gb))* Math.Cos(ToNumber(var__main_de))- Math.Sin(ToNumber(var__main_de)) * Math.Cos(ToNumber(var__main_sl) - ToNumber(var__main_ra)) ))).ToString(cul);
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_parallacticangle");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}

		private string __main_mnuregister_click()
		{
			string functionReturnValue = "";
			string var__main_key = "";
			try
			{
				// The timer is stopped while the prompt is open and restarted afterwards, except
				// on a successful match, which returns first and leaves it stopped.
				__main_timerreg.Enabled = bool.Parse(("false").ToLower(cul));
				var__main_key = __main_input.Show("Please enter your registration key\r\nand press the [OK] button.", "Registration", "", -1, -1);
				// Only an exact match with var__main_honyaku registers: the value is stored as
				// "Owner" under var__main_regkey, and the menu item is disabled so that it cannot
				// be used again.
				if (var__main_key == var__main_honyaku)
				{
					//Write registration key in registry:
					__main_reg.RootKey(2147483649u);
					__main_reg.SetStringValue(var__main_regkey, "Owner", var__main_honyaku);
					((int) MessageBox.Show("The software is now registered. Thank you!", " Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)).ToString(cul);
					__main_mnuregister.Enabled = bool.Parse(("false").ToLower(cul));
					return "";
				}
				// Cancelling leaves the key unchanged
				if (var__main_key != "")
				{
					((int) MessageBox.Show("Wrong registration key!", " Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)).ToString(cul);
				}
				__main_timerreg.Enabled = bool.Parse(("true").ToLower(cul));
				functionReturnValue = "";
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_mnuregister_click");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}

		/// <summary>
		/// Returns the text between the first match of var__main_x and the next "&lt;/". For
		/// example, xml "&lt;a&gt;&lt;b&gt;42&lt;/b&gt;&lt;/a&gt;" with x "&lt;b&gt;" gives start 3
		/// and end 8, so the result is a substring from 6 of length 2, "42".
		/// </summary>
		private string __main_parsexml(string var__main_xml,string var__main_x)
		{
			string functionReturnValue = "";
			string var__main_start = "";
			string var__main_end = "";
			try
			{
				var__main_start = var__main_xml.IndexOf(var__main_x, 0).ToString(cul);
				// A match at index 0 counts the same as no match (-1): both return "".
				if (ToNumber(var__main_start) >  0)
				{
					var__main_end = var__main_xml.IndexOf("</", (int) (ToNumber(var__main_start) + var__main_x.Length)).ToString(cul);
					// If no "</" follows the match, IndexOf returns -1, which is below start, so
					// "" is returned.
					if (ToNumber(var__main_end) >  ToNumber(var__main_start))
					{
						functionReturnValue = Other.SubString(var__main_xml, (int) (ToNumber(var__main_start) + var__main_x.Length), (int) (ToNumber(var__main_end) - ToNumber(var__main_start) - var__main_x.Length));
					}
					else
					{
						functionReturnValue = "";
					}
				}
				else
				{
					functionReturnValue = "";
				}
			}
			catch (Exception var__main_error)
			{
				ShowError(var__main_error, "__main_parsexml");
				functionReturnValue = "";
			}
			return functionReturnValue;
		}
	}
}
