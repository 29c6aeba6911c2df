/*
 * Converts angles and times, computes sidereal time, rise and set times and a radial-velocity
 * amplitude for the b4p form, and handles several of its menu and list events. Numbers travel as
 * strings formatted with the culture cul, and every read treats an empty string as 0.
 * __main_juliandate turns a tick count into the shared fields jd, t, ep and sl. __main_riseset
 * then reads t together with gb, gl, zt and sv, so the date must be set first for rise and set
 * times to match it. Errors go to ShowError with the method's name and an empty string is
 * returned, except in the download handler, which retries through its offline branch.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Windows.Forms;
using Dbasic.EnhancedControls;
namespace Dbasic {
	public partial class b4p: Form {
		/// <summary>
		/// Splits a signed decimal angle into a sign and degree, minute and second fields, each
		/// padded to two digits. Minutes and seconds are scaled by 59.9999 rather than 60, so a
		/// fraction below 1 never floors to 60. For 12.3456, r is 12, b is 0.3456×59.9999 ≈ 20.736
		/// and d is 0.736×59.9999 ≈ 44.16, which gives "+12°20'44\"". An empty string reads as 0
		/// and gives "+00°00'00\"", and degrees of 100 or more print with three digits.
		/// </summary>
		private string __main_degreede(string var__main_x) {
			string var__main_b = "";
			string var__main_d = "";
			string var__main_r = "";
			try {
				{
					var__main_r = Math.Floor(Math.Abs((var__main_x==""?0d:double.Parse(var__main_x, cul)))).ToString(cul);
					var__main_b = (((Math.Abs((var__main_x==""?0d:double.Parse(var__main_x, cul)))-(var__main_r==""?0d:double.Parse(var__main_r, cul)))*59.9999)).ToString(cul);
					var__main_d = (((var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))-Math.Floor((var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))))*59.9999).ToString(cul);
					// Zero counts as positive. r, b and d were all built from |x|, so the sign
					// appears only as the prefix.
					if ((var__main_x=="" 	? 0d : double.Parse(var__main_x, cul)) >= 0) {
						{
							return 	string.Concat(new string[] {"+"
							,
							((int)(var__main_r=="" 		? 0d : double.Parse(var__main_r, cul))).ToString("d2", cul)
							,
							"°"
							,
							((int)Math.Floor((var__main_b=="" 		? 0d : double.Parse(var__main_b, cul)))).ToString("d2", cul)
							,
							"'"
							,
							((int)Math.Floor((var__main_d=="" 		? 0d : double.Parse(var__main_d, cul)))).ToString("d2", cul)
							,
							"\""});
						}
					}
					else{
						{
							var__main_r = Math.Abs((var__main_r==""?0d:double.Parse(var__main_r, cul))).ToString(cul);
							return 	string.Concat(new string[] {"-"
							,
							((int)(var__main_r=="" 	? 0d : double.Parse(var__main_r, cul))).ToString("d2", cul)
							,
							"°"
							,
							((int)Math.Floor((var__main_b=="" 	? 0d : double.Parse(var__main_b, cul)))).ToString("d2", cul)
							,
							"'"
							,
							((int)Math.Floor((var__main_d=="" 	? 0d : double.Parse(var__main_d, cul)))).ToString("d2", cul)
							,
							"\""});
						}
					}
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_degreede");
				return "";}
		}
		/// <summary>
		/// Converts a DateTime tick count in x into astronomical quantities stored in shared
		/// fields, and returns an empty string. The clock time, less zt plus sv hours, becomes the
		/// angle c at 15 degrees per hour. A day has 8.64E+11 ticks and tick 0 falls at Julian date
		/// 1721425.5. So 2000-01-01 12:00, which is 730119.5 days of ticks, gives jd 2451545 when
		/// zt and sv are 0.
		/// </summary>
		private string __main_juliandate(string var__main_x) {
			string var__main_c = "";
			string var__main_b = "";
			string var__main_o = "";
			try {
				{
					var__main_lnow = var__main_x;
					var__main_c = __main_ang(((((new DateTime((long)(var__main_x==""?0d:double.Parse(var__main_x, cul)))).Hour-((var__main_zt==""?0d:double.Parse(var__main_zt, cul))+(var__main_sv==""?0d:double.Parse(var__main_sv, cul))))+(new DateTime((long)(var__main_x==""?0d:double.Parse(var__main_x, cul)))).Minute/60d+(new DateTime((long)(var__main_x==""?0d:double.Parse(var__main_x, cul)))).Second/3600d)*15).ToString(cul));
					var__main_jd = ((var__main_x==""?0d:double.Parse(var__main_x, cul))/8.64E+11+1.7214255E+06-((var__main_zt==""?0d:double.Parse(var__main_zt, cul))+(var__main_sv==""?0d:double.Parse(var__main_sv, cul)))/24).ToString(cul);
					// t counts Julian centuries of 36525 days from jd 2451545, with a fixed
					// 0.00074074 days added.
					var__main_t = ((((var__main_jd=="" 	? 0d : double.Parse(var__main_jd, cul))-2451545)+0.00074074)/36525).ToString(cul);
					// o drops jd to the preceding value ending in .5, the start of that day. For
					// jd 2451545.3, floor(2451544.8)+0.5 gives 2451544.5, and b measures centuries
					// from 2451545 to that point for the cubic at 74.
					var__main_o = (Math.Floor(((var__main_jd=="" 	? 0d : double.Parse(var__main_jd, cul))-0.5))+0.5).ToString(cul);
					var__main_b = (((var__main_o=="" 	? 0d : double.Parse(var__main_o, cul))-2451545)/36525).ToString(cul);
					// ep is the mean-obliquity polynomial in t in degrees, turned into radians by
					// dividing by rad, which holds degrees per radian throughout this class.
					var__main_ep = ((23.4392911-0.0130041*(var__main_t=="" 	? 0d : double.Parse(var__main_t, cul))-0.000000163888*(var__main_t=="" 	? 0d : double.Parse(var__main_t, cul))*(var__main_t=="" 	? 0d : double.Parse(var__main_t, cul))+0.000000503611*(var__main_t=="" 	? 0d : double.Parse(var__main_t, cul))*(var__main_t=="" 	? 0d : double.Parse(var__main_t, cul))*(var__main_t=="" 	? 0d : double.Parse(var__main_t, cul)))/(var__main_rad==""?0d:double.Parse(var__main_rad, cul))).ToString(cul);
					var__main_sl = (100.46061837+36000.770053608*(var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))+0.000387933*(var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))*(var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))-(var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))*(var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))*(var__main_b=="" 	? 0d : double.Parse(var__main_b, cul))/38710000).ToString(cul);
					// The time angle c since that day start is scaled by 1.00273790935 sidereal
					// degrees per solar degree and added to the day-start value. The next line
					// converts the sum to radians and adds gl, so gl is taken in radians.
					var__main_sl = __main_ang((((	var__main_sl=="" ? 0d : double.Parse(var__main_sl, cul))+(		var__main_c=="" 	? 0d : double.Parse(var__main_c, cul))*1.00273790935)).ToString(cul));
					var__main_sl = __main_pai((((	var__main_sl=="" ? 0d : double.Parse(var__main_sl, cul))/(var__main_rad==""?0d:double.Parse(var__main_rad, cul)))+(var__main_gl==""?0d:double.Parse(var__main_gl, cul))).ToString(cul));
					return "";
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_juliandate");
				return "";}
		}
		/// <summary>
		/// Compares the Owner value read through __main_reg under var__main_regkey with
		/// var__main_honyaku. On a match the register menu item is disabled, and otherwise Enabled
		/// is set on timerreg; nothing else changes. bool.Parse of the lowered literals yields
		/// false and true.
		/// </summary>
		private string __main_registration() {
			try {
				{
					if (RCompareEqual(Other.GetStringFromObject(__main_reg.GetValue(var__main_regkey, "Owner")), var__main_honyaku)) {
						{
							__main_mnuregister.Enabled = bool.Parse("false".ToLower(cul));
							return "";
						}
					}
					else{
						{
							__main_timerreg.Enabled = bool.Parse("true".ToLower(cul));
							return "";
						}
					}
				}
			}
			catch (System.Exception __catchVar2) {
				ShowError(__catchVar2, "__main_registration");
				return "";}
		}
		/// <summary>
		/// Turns a fixed-width colon-separated string into a decimal number by reading each field
		/// at a set character offset, so separators must sit exactly at the expected positions.
		/// With w equal to "1", each field has two digits, so "05:30:36" gives 5 + 30/60 + 36/3600
		/// = 5.51. Any other w expects a three-character signed degree field, as in "+45:15:00",
		/// which gives 45.25. A short or non-numeric field throws, and "" is returned.
		/// </summary>
		private string __main_sexagesimal2decimal(string var__main_x,string var__main_w) {
			string var__main_g = "";
			try {
				{
					if (LCompareEqual(var__main_w, "1")) {
						{
							return (Math.Floor(double.Parse(Other.SubString(var__main_x,0,2), cul))+double.Parse(Other.SubString(var__main_x,3,2), cul)/60+double.Parse(Other.SubString(var__main_x,6,2), cul)/3600).ToString(cul);
						}
					}
					else{
						{
							var__main_g = Math.Floor(double.Parse(Other.SubString(var__main_x,0,3), cul)).ToString(cul);
							// For negative degrees, minutes and seconds are subtracted so the
							// whole value stays negative. For example, -12:30:00 gives -12.5, and
							// -00:30:00, whose degrees floor to 0, gives -0.5 by its sign.
							if (LCompareEqual(Other.SubString(var__main_x,0,1), "-")) {
								{
									return (Math.Floor(double.Parse(Other.SubString(var__main_x,0,3), cul))-double.Parse(Other.SubString(var__main_x,4,2), cul)/60-double.Parse(Other.SubString(var__main_x,7,2), cul)/3600).ToString(cul);
								}
							}
							else{
								{
									return (Math.Floor(double.Parse(Other.SubString(var__main_x,0,3), cul))+double.Parse(Other.SubString(var__main_x,4,2), cul)/60+double.Parse(Other.SubString(var__main_x,7,2), cul)/3600).ToString(cul);
								}
							}
						}
					}
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_sexagesimal2decimal");
				return "";}
		}
		/// <summary>
		/// Computes local rise and set times for the angles rb and de, in radians, with the shared
		/// angles gb and gl, and stores them as strings in lrt and lst; the return value is always
		/// "". The altitude threshold a is rf plus 0.585556 degrees plus 0.03534·√al, converted to
		/// radians. It reads t, so __main_juliandate must run first.
		/// </summary>
		private string __main_riseset(string var__main_rb,string var__main_de,string var__main_rf,string var__main_al) {
			string var__main_a = "";
			string var__main_s = "";
			string var__main_h = "";
			string var__main_d = "";
			string var__main_k = "";
			string var__main_ang = "";
			try {
				{
					var__main_ang = (Math.Sin((var__main_de==""?0d:double.Parse(var__main_de, cul)))/Math.Cos((var__main_gb==""?0d:double.Parse(var__main_gb, cul)))).ToString(cul);
					// When |sin(de)/cos(gb)| exceeds 0.99, the object is treated as circumpolar or
					// never rising. Just below that limit the altitude term can still take the
					// argument of Acos below out of -1..1, so it is held at the nearer end there.
					if (Math.Abs((var__main_ang=="" 	? 0d : double.Parse(var__main_ang, cul))) > 0.99) {
						{
							var__main_lrt = "0";
							var__main_lst = "0";
							return "";
						}
					}
					else{
						{
							var__main_a = (((var__main_rf==""?0d:double.Parse(var__main_rf, cul)) + 0.585556 + 0.03534*Math.Sqrt((var__main_al==""?0d:double.Parse(var__main_al, cul))))/(var__main_rad==""?0d:double.Parse(var__main_rad, cul))).ToString( cul);
							// Radians times rad gives degrees, and 15 degrees make an hour, so an
							// rb of π becomes a k of 12 hours. h turns gl into hours the same way,
							// with its sign reversed.
							var__main_k = ((var__main_rb==""?0d:double.Parse(var__main_rb, cul))*(var__main_rad==""?0d:double.Parse(var__main_rad, cul))/15).ToString( cul);
							var__main_h = (0-(var__main_gl==""?0d:double.Parse(var__main_gl, cul))*(var__main_rad==""?0d:double.Parse(var__main_rad, cul))/15).ToString( cul);
							var__main_d = (0-Math.Tan((var__main_gb==""?0d:double.Parse(var__main_gb, cul)))*Math.Tan((var__main_de==""?0d:double.Parse(var__main_de, cul)))-Math.Sin((var__main_a==""?0d:double.Parse(var__main_a, cul)))/Math.Cos((var__main_de==""?0d:double.Parse(var__main_de, cul)))*Math.Cos((var__main_gb==""?0d:double.Parse(var__main_gb, cul)))).ToString( cul);
							// Acos yields 0 to π radians, so d ends as 0 to 12 hours. An argument
							// of 0 gives π/2, which is 90 degrees and so 6 hours.
							var__main_d = (Math.Acos(Math.Max(-1, Math.Min(1, (var__main_d==""?0d:double.Parse(var__main_d, cul)))))*(var__main_rad==""?0d:double.Parse(var__main_rad, cul))/15).ToString( cul);
							// s is a quadratic in t in hours, passed through __main_hrs, and is
							// subtracted from both times below.
							var__main_s = __main_hrs((6.697374558+2400.051336*(var__main_t==""?0d:double.Parse(var__main_t, cul))+0.0000258622*(var__main_t==""?0d:double.Parse(var__main_t, cul))*(var__main_t==""?0d:double.Parse(var__main_t, cul))).ToString(cul));
							// With k in 0 to 24 hours and d in 0 to 12, adding 24 keeps 24 + k − d
							// at 12 or more before h and s are applied.
							var__main_lrt = (24+(var__main_k==""?0d:double.Parse(var__main_k, cul))-(var__main_d==""?0d:double.Parse(var__main_d, cul))).ToString(cul);
							var__main_lrt = ((var__main_lrt==""?0d:double.Parse(var__main_lrt, cul))+(var__main_h==""?0d:double.Parse(var__main_h, cul))).ToString(cul);
							// 0.9972695663 is the reciprocal of the 1.00273790935 used in
							// __main_juliandate, so sidereal hours become solar hours here. Adding
							// zt and sv afterwards gives clock time.
							var__main_lrt = (((var__main_lrt==""?0d:double.Parse(var__main_lrt, cul))-(var__main_s==""?0d:double.Parse(var__main_s, cul)))*0.9972695663).ToString( cul);
							var__main_lrt = __main_hrs(((var__main_lrt==""?0d:double.Parse(var__main_lrt, cul))+(var__main_zt==""?0d:double.Parse(var__main_zt, cul))+(var__main_sv==""?0d:double.Parse(var__main_sv, cul))).ToString(cul));
							// The set time repeats the rise steps, with k + d in place of 24 + k −
							// d.
							var__main_lst = ((var__main_k==""?0d:double.Parse(var__main_k, cul))+(var__main_d==""?0d:double.Parse(var__main_d, cul))).ToString(cul);
							var__main_lst = ((var__main_lst==""?0d:double.Parse(var__main_lst, cul))+(var__main_h==""?0d:double.Parse(var__main_h, cul))).ToString(cul);
							var__main_lst = (((var__main_lst==""?0d:double.Parse(var__main_lst, cul))-(var__main_s==""?0d:double.Parse(var__main_s, cul)))*0.9972695663).ToString( cul);
							var__main_lst = __main_hrs(((var__main_lst==""?0d:double.Parse(var__main_lst, cul))+(var__main_zt==""?0d:double.Parse(var__main_zt, cul))+(var__main_sv==""?0d:double.Parse(var__main_sv, cul))).ToString(cul));
							return "";
						}
					}
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_riseset");
				return "";}
		}
		/// <summary>
		/// Returns (2πG/P)^(1/3) times Mp/(Ms+Mp)^(2/3), divided by √(1-e²), in m/s. Planet mass mj
		/// is in Jupiter masses and star mass ms in solar masses, both converted to kg, and gg, in
		/// cgs units, times 1E-03 is G in m³/kg/s². ps times spd converts the period into seconds.
		/// An eccentricity of 1 or more gives infinity or NaN.
		/// </summary>
		private string __main_doppler(string var__main_mj,string var__main_ms,string var__main_ps,string var__main_exp) {
			string var__main_a = "";
			try {
				{
					var__main_ps = ((var__main_ps==""?0d:double.Parse(var__main_ps, cul))*(var__main_spd==""?0d:double.Parse(var__main_spd, cul))).ToString( cul);
					var__main_mj = ((var__main_mj==""?0d:double.Parse(var__main_mj, cul))*1.8987919344E+27).ToString( cul);
					var__main_ms = ((var__main_ms==""?0d:double.Parse(var__main_ms, cul))*1.9891E+30).ToString( cul);
					var__main_a = (2* (var__main_pi==""?0d:double.Parse(var__main_pi, cul))* (var__main_gg==""?0d:double.Parse(var__main_gg, cul))*1E-03/ (var__main_ps==""?0d:double.Parse(var__main_ps, cul))*(new DDouble(0.3333333333333333))).ToString(cul);
					var__main_a = ((var__main_a==""?0d:double.Parse(var__main_a, cul))* (var__main_mj==""?0d:double.Parse(var__main_mj, cul))/(((var__main_ms==""?0d:double.Parse(var__main_ms, cul))+(var__main_mj==""?0d:double.Parse(var__main_mj, cul)))*(new DDouble(0.6666666666666666)))).ToString(cul);
					// For exp 0.6, 1 − 0.36 = 0.64 and √0.64 = 0.8, so the result is 1.25 times a.
					return ((var__main_a==""?0d:double.Parse(var__main_a, cul))*1/Math.Sqrt(1-(var__main_exp==""?0d:double.Parse(var__main_exp, cul))*(var__main_exp==""?0d:double.Parse(var__main_exp, cul)))).ToString(cul);
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_doppler");
				return "";}
		}
		/// <summary>
		/// Handles a choice in the transit list. index selects a row of tbltr, and value is not
		/// read. Columns are found by their position in the first table style, so reordering the
		/// grid's column styles changes which field lands in each variable. The row fills the
		/// shared transit fields, then the picture and labels are refreshed and both ephemeris
		/// routines run with hjd0 and pe. An empty index reads as row 0, and a fractional index is
		/// truncated by the int cast.
		/// </summary>
		private string __main_cmbtransit_selectionchanged(string var__main_index,string var__main_value) {
			try {
				{
					__main_labtrname.Text = " " + ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[4].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)))+" Transits";
					var__main_hjd0 = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[6].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_pe = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[5].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_exo_ra = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[2].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_exo_de = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[3].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_p_td = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[7].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_p_rd = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[9].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_s_rd = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[8].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					var__main_p_in = ((string)(__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[10].MappingName,(int)(var__main_index==""?0d:double.Parse(var__main_index, cul)), true)));
					__main_getnewdbindex();
					__main_frmexotransit.drawImage(__main_frmexotransit.graphics, Other.GetBitmapFromString("images\\"+ var__main_s_img) ,0,-25,240,145);
					__main_labnext.Text = ("Next Transit - Duration "+__main_min2time(var__main_p_td)+"\r\nT0 (HJD) "+var__main_hjd0);
					// DoEvents lets the new image and label paint before the ephemeris
					// calculations, which run on the same thread.
					Application.DoEvents();
					__main_caltransitephem(var__main_hjd0,var__main_pe);
					__main_caltransitephemlist(var__main_hjd0,var__main_pe);
					return "";
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_cmbtransit_selectionchanged");
				return "";}
		}
		/// <summary>
		/// Writes keigai.ini in b4pdir as UTF-8: eleven lines from loc[0] to loc[10], each followed
		/// by a comma, then twenty lines of "0,", which makes thirty-one lines in all. CRLF pairs
		/// are removed from each entry, and the result is written back into loc, so no entry spans
		/// two lines. A null entry is written as ",". loc needs at least 11 elements, or the index
		/// throws.
		/// </summary>
		private string __main_saveinifile() {
			string var__main_t = "";
			string var__main_i = "";
			string var__main_q = "";
			try {
				{
					htStreams.Add(("_main_c1"), new CStreamWriter(System.IO.Path.Combine(b4pdir, "keigai.ini"), false, System.Text.Encoding.UTF8));
					var__main_i = "0";
					// The counter is kept as a string and reparsed on every test and step, and the
					// ≤ test makes the range 0 through 10 inclusive.
					for (;((var__main_i==""?0d:double.Parse(var__main_i, cul)) <= 10);var__main_i = (((((var__main_i==""?0d:double.Parse(var__main_i, cul)))+1)).ToString(cul))) {
					
					{
						((string[])(var__main_loc))[(int)(var__main_i==""?0d:double.Parse(var__main_i, cul))] = (((var__main_q = ((string[])(var__main_loc))[(int)(var__main_i==""?0d:double.Parse(var__main_i, cul))]) == null ? "" : var__main_q).Replace("\r\n",""));
						((System.IO.StreamWriter)htStreams["_main_c1"]).WriteLine((((var__main_t = ((string[])(var__main_loc))[(int)(var__main_i==""?0d:double.Parse(var__main_i, cul))]) == null ? "" : var__main_t) + ","));
					}
					}
					
					// Starting at 1 and stopping after 20 writes exactly twenty "0," lines.
					var__main_i = "1";
					for (;((var__main_i==""?0d:double.Parse(var__main_i, cul)) <= 20);var__main_i = (((((var__main_i==""?0d:double.Parse(var__main_i, cul)))+1)).ToString(cul))) {
					
					{
						((System.IO.StreamWriter)htStreams["_main_c1"]).WriteLine("0,");
					}
					}
					// Removing the key after closing frees "_main_c1" for the Add in the next
					// call.
					if (htStreams.Contains("_main_c1")) {
						((IStream)htStreams["_main_c1"]).Close();
						htStreams.Remove("_main_c1");
						GC.Collect();
					}
					return "";
				}
			}
			catch (System.Exception e) {
				ShowError(e, "__main_saveinifile");
				return "";}
		}
		/// <summary>
		/// Downloads planet statistics. Errors raised before __local_errPointer is set go to
		/// ShowError. Errors after it store the partial response in localVars, set
		/// err__main_mnupcount_click to 1 and re-enter this method, which then takes the offline
		/// branch. The order of these assignments is what routes the re-entry.
		/// </summary>
		private string __main_mnupcount_click() {
			string var__main_xml = "";
			int __local_errPointer = 0;
			try {
				// Re-entry after a failed download: the response it left open is closed. The flag is
				// cleared first, so a second failure inside this branch does not loop forever.
				if (err__main_mnupcount_click > 0) {
					var__main_xml = localVars[0];
					if (err__main_mnupcount_click == 1) {
						err__main_mnupcount_click = 0;
						if (__main_response.Value != null) {
							__main_response.Close();
						}
						System.Windows.Forms.Cursor.Current = Cursors.Default;
						__main_readcurrentcount();
						__main_displaylatestplanet();
						MessageBox.Show("Device is offline. Last saved data is shown if available."," Keigai",MessageBoxButtons.OK,MessageBoxIcon.Information,MessageBoxDefaultButton.Button1);
						return "";
					}
				}
				// The wait cursor and splash image are shown, and DoEvents paints them before the
				// download starts.
				System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
				__main_frmpcount.drawImage(__main_frmpcount.graphics, Other.GetBitmapFromString("pcount.jpg") ,0,20,240,185);
				__main_frmpcount.show();
				Application.DoEvents();
				// From here on, any exception sends control to the offline branch rather than to
				// ShowError. That covers request creation, the read, the parse, the image fetch
				// and the save.
				__local_errPointer = 1;
				// Each object is removed from htControls before its replacement is added under the
				// same key, so the entry names the current request or response. htShemotAzamim
				// gets the object-to-name mapping only when it is missing.
				htControls.Remove("__main_request");
				__main_request = new HTTP.WebRequest("http://planetquest.jpl.nasa.gov/atlas/xml/planetstats.cfm");
				htControls.Add("__main_request", __main_request);
				if (!CEnhancedObject.htShemotAzamim.Contains(__main_request)) {
					CEnhancedObject.htShemotAzamim.Add(__main_request, "__main_request");
				}
				htControls.Remove("__main_response");
				__main_response = new HTTP.WebResponse();
				htControls.Add("__main_response", __main_response);
				if (!CEnhancedObject.htShemotAzamim.Contains(__main_response)) {
					CEnhancedObject.htShemotAzamim.Add(__main_response, "__main_response");
				}
				__main_response.Value = __main_request.GetResponse();
				var__main_xml = __main_response.GetString();
				__main_response.Close();
				// pc receives eight values, indexes 0 to 7, each the text of one tag found by
				// __main_parsexml. Index 6 joins lpsize and lpsizecomp with " x ".
				var__main_pc[0] = __main_parsexml(var__main_xml,"<planetcount>");
				var__main_pc[1] = __main_parsexml(var__main_xml,"<starcount>");
				var__main_pc[2] = __main_parsexml(var__main_xml,"<mpscount>");
				var__main_pc[3] = __main_parsexml(var__main_xml,"<earthcount>");
				var__main_pc[4] = __main_parsexml(var__main_xml,"<lpname>");
				var__main_pc[5] = __main_parsexml(var__main_xml,"<lpdistance>");
				var__main_pc[6] = __main_parsexml(var__main_xml,"<lpsize>")+" x "+__main_parsexml(var__main_xml,"<lpsizecomp>");
				var__main_pc[7] = __main_parsexml(var__main_xml,"<lporbit>");
				// The thumbnail named by lpimagethm is saved as lpcur.jpg. The counts are then
				// saved before they are displayed, while the offline branch displays after
				// __main_readcurrentcount instead.
				__main_getimage("http://planetquest.jpl.nasa.gov/atlas/images/"+__main_parsexml(var__main_xml,"<lpimagethm>"),"lpcur.jpg");
				__main_savecurrentcount();
				__main_displaylatestplanet();
				System.Windows.Forms.Cursor.Current = Cursors.Default;
				return "";
			}
			catch (System.Exception e) {
				// A pointer of 0 means the failure came before the download began, for example
				// while drawing the splash, so it is reported through ShowError.
				if (__local_errPointer > 0) {
					lastError = e;
					err__main_mnupcount_click=__local_errPointer;
					localVars = new string[] {var__main_xml};
					return __main_mnupcount_click();
				}
				ShowError(e, "__main_mnupcount_click");
				return "";}
		}
	}
}
