/*
 * Builds sky-mode KML exports of planet records, converts star and angle values, and handles
 * several form events, all inside the partial class b4p. Methods pass data through shared instance
 * fields: code sets the record index var__main_e, calls __main_getdata to fill the var__main_p_*
 * and var__main_s_* fields, then reads them. Numbers are kept as strings, parsed and formatted
 * with cul, and an empty string is read as 0. File streams live in htStreams under the key
 * "_main_c1", which is added, used, closed and removed within one method. Every method catches
 * exceptions, reports them through ShowError and then returns an empty string.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using Dbasic;
using Dbasic.EnhancedControls;

namespace Dbasic {
	public partial class b4p {
		/// <summary>
		/// Passing "1" exports every record index from 0 through var__main_exocount into
		/// gsky\allplanets.kml. Any other value exports only the current record into
		/// gsky\&lt;var__main_p_n&gt;.kml. Both paths are under b4pdir.
		/// </summary>
		private string __main_generategsky(string var__main_all) {
			try {
				
				// The form stays disabled for the whole export and is re-enabled at the end.
				// Application.DoEvents inside the loop lets the UI repaint, but this keeps the
				// user from starting a second export or changing the selection meanwhile. If an
				// exception is caught, the catch closes the file and re-enables the form.
				__main_frmexo.Enabled = false;
				string var__main_eq = "";
				string var__main_hea = "";
				string var__main_e1 = "";
				string var__main_start = "";
				string var__main_exocounter = "";
				string var__main_long = "";
				string var__main_lat = "";
				
				// This header holds the XML prologue, the icon style and the opening Folder tag.
				// The closing Folder, Document and kml tags are added after the loop.
				var__main_hea = var__main_hea + "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" + "\r\n";
				var__main_hea = var__main_hea + "<kml xmlns=\"http://earth.google.com/kml/2.2\" hint=\"target=sky\">" + "\r\n";
				
				var__main_hea = var__main_hea + "<Document>" + "\r\n";
				var__main_hea = var__main_hea + "	<name>torvetro keigai</name>" + "\r\n";
				var__main_hea = var__main_hea + "	<StyleMap id=\"471\">" + "\r\n";
				
				var__main_hea = var__main_hea + "		<Pair>" + "\r\n";
				var__main_hea = var__main_hea + "			<key>normal</key>" + "\r\n";
				var__main_hea = var__main_hea + "			<styleUrl>#471:default Select all (site) (normal)</styleUrl>" + "\r\n";
				
				
				var__main_hea = var__main_hea + "		</Pair>" + "\r\n";
				var__main_hea = var__main_hea + "		<Pair>" + "\r\n";
				var__main_hea = var__main_hea + "			<key>highlight</key>" + "\r\n";
				var__main_hea = var__main_hea + "			<styleUrl>#471:default Select all (site) (normal)</styleUrl>" + "\r\n";
				var__main_hea = var__main_hea + "		</Pair>" + "\r\n";
				
				var__main_hea = var__main_hea + "	</StyleMap>" + "\r\n";
				var__main_hea = var__main_hea + "	<Style id=\"471:default Select all (site) (normal)\">" + "\r\n";
				
				var__main_hea = var__main_hea + "		<IconStyle>" + "\r\n";
				var__main_hea = var__main_hea + "			<scale>1</scale>" + "\r\n";
				var__main_hea = var__main_hea + "			<Icon>" + "\r\n";
				var__main_hea = var__main_hea + "				<href>exo.png</href>" + "\r\n";
				var__main_hea = var__main_hea + "			</Icon>" + "\r\n";
				var__main_hea = var__main_hea + "		</IconStyle>" + "\r\n";
				
				var__main_hea = var__main_hea + "	</Style>" + "\r\n";
				var__main_hea = var__main_hea + "	<Folder>" + "\r\n";
				var__main_hea = var__main_hea + "		<name>ExoPlanets</name>" + "\r\n";
				var__main_hea = var__main_hea + "		<visibility>1</visibility>" + "\r\n";
				var__main_hea = var__main_hea + "		<open>1</open>" + "\r\n";
				
				
				if (LCompareEqual(var__main_all, "1")) {
					
					// Saves the selected record index so it can be restored once the loop has
					// walked through every record.
					var__main_e1 = var__main_e;
					var__main_start = "0";
					
					var__main_exocounter = var__main_exocount;
					
					__main_prgbar.Width = 0;
					__main_prgbar.Visible = true;
					// Writing the header with append set to false truncates any earlier export.
					// The writer is then closed, removed and reopened in append mode so the
					// placemarks follow the header.
					htStreams.Add("_main_c1", new CStreamWriter(Path.Combine(b4pdir, "gsky\\allplanets.kml"), false, Encoding.UTF8));
					((CStreamWriter)htStreams["_main_c1"]).WriteLine(var__main_hea);
						
					if (htStreams.Contains("_main_c1")) {
						((IStream)htStreams["_main_c1"]).Close();
						htStreams.Remove("_main_c1");
						GC.Collect();
					}
					htStreams.Add("_main_c1", new CStreamWriter(Path.Combine(b4pdir, "gsky\\allplanets.kml"), true, Encoding.UTF8));
					
				} else {
					
					// Start and end are the same index, so the loop body runs once for the current
					// record.
					var__main_start = var__main_e;
					var__main_exocounter = var__main_e;
					
					htStreams.Add("_main_c1", new CStreamWriter(Path.Combine(b4pdir, "gsky\\" + var__main_p_n + ".kml"), false, Encoding.UTF8));
					((CStreamWriter)htStreams["_main_c1"]).WriteLine(var__main_hea);
					
					if (htStreams.Contains("_main_c1")) {
						((IStream)htStreams["_main_c1"]).Close();
						htStreams.Remove("_main_c1");
						GC.Collect();
					}
					htStreams.Add("_main_c1", new CStreamWriter(Path.Combine(b4pdir, "gsky\\" + var__main_p_n + ".kml"), true, Encoding.UTF8));
					
				}
				
				// The loop is inclusive: with var__main_exocount "3" it visits indexes 0, 1, 2 and
				// 3.
				var__main_e = var__main_start;
				
				var loopEnd = (var__main_exocounter=="" ? 0 : double.Parse(var__main_exocounter, cul));
				double loopCounter = double.Parse(var__main_e, cul);
				while (loopCounter<=loopEnd) {
					
					var__main_eq = "";
					
					// Order matters. __main_getdata loads the record at var__main_e, and
					// __main_physparam and __main_equilibrium then work from the fields it filled.
					// The equilibrium result is shown as "A=" in the temperature line.
					__main_getdata();
					__main_physparam();
					var__main_eq = __main_equilibrium();
					
					
					var__main_long = "";
					// The "1" form of the right ascension is multiplied by 15 and shifted by -180
					// to give the longitude. For example, a decimal value of 6 gives 90 - 180 =
					// -90.
					var__main_long = ((double.Parse(__main_sexagesimal2decimal(var__main_s_ra, "1"), cul) * 15)-180).ToString(cul);
					var__main_lat = "";
					var__main_lat = __main_sexagesimal2decimal(var__main_s_de, "2");
					
					
					// The bar fills 240 pixels in proportion to the index. For example, with
					// var__main_exocount 400 and index 100, the width is 240 / 400 * 100 = 60. In
					// single mode the bar is never made visible.
					__main_prgbar.Width = (int)(240 / (var__main_exocount=="" ? 0 : double.Parse(var__main_exocount, cul)) * (var__main_e=="" ? 0 : double.Parse(var__main_e, cul)));
					{
						// Lets the window repaint the progress bar between records.
						Application.DoEvents();
					}
					
					
					// Each pass starts a fresh placemark string in var__main_hea, reusing the
					// header variable.
					var__main_hea = "";
					var__main_hea = var__main_hea + "		<Placemark>" + "\r\n";
					var__main_hea = var__main_hea + "	    <name>" + var__main_p_n + "</name>" + "\r\n";
					
					var__main_hea = var__main_hea + "		<description><![CDATA[<font face=\"verdana\">" + "\r\n";
					var__main_hea = var__main_hea + "       Planet Data<hr size=\"1\" noshade=\"noshade\">" + "\r\n";
					var__main_hea = var__main_hea + "Jupiter masses: " + var__main_p_m + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Semi-major axis: " + var__main_p_a + " AU<br>" + "\r\n";
					var__main_hea = var__main_hea + "Orbital period: " + var__main_p_p + " days<br>" + "\r\n";
					var__main_hea = var__main_hea + "Eccentricity: " + var__main_p_e + "<br>" + "\r\n";
					// Both temperatures are in kelvin and are shown in Celsius by subtracting 273,
					// so 300 is shown as 27.
					var__main_hea = var__main_hea + "Equilibrium temp: " + 
						Math.Round(((var__main_tem_p=="" ? 0 : double.Parse(var__main_tem_p, cul))-273), 0).ToString(cul) + " to " + Math.Round(((var__main_tem_a=="" ? 0 : double.Parse(var__main_tem_a, cul))-273), 0).ToString(cul) + "°C (A=" + var__main_eq + ")<br>" + "\r\n";
					var__main_hea = var__main_hea + "Doppler velocity: " + var__main_p_v + " m/s<br><br>" + "\r\n";
					
					var__main_hea = var__main_hea + "Star Data<hr size=\"1\" noshade=\"noshade\"><br>" + "\r\n";
					var__main_hea = var__main_hea + "<img src=\"../images/" + var__main_s_img + "\" width=\"240\"><br>";
					// 6.8 is divided by 60, then multiplied by the star distance var__main_s_d and
					// divided by var__main_rad.
					var__main_hea = var__main_hea + "FOV: 6.8' (" + __main_roundvalue((6.8/60 * (var__main_s_d=="" ? 0 : double.Parse(var__main_s_d, cul)) / (var__main_rad=="" ? 0 : double.Parse(var__main_rad, cul))).ToString(cul)) + " light-years) wide<br><br>" + "\r\n";
					var__main_hea = var__main_hea + "Constellation: " + var__main_s_c + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Known planets: " + var__main_s_pl + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Right ascension: " + var__main_s_ra + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Declination: " + var__main_s_de + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Spectral class: " + var__main_s_sp + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "B-V color index: " + var__main_s_b + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Eff temperature: " + var__main_s_tf + "&deg;K<br>" + "\r\n";
					var__main_hea = var__main_hea + "Magnitude: " + var__main_s_h + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Abs magnitude: " + Math.Round((var__main_s_ab=="" ? 0 : double.Parse(var__main_s_ab, cul)), 2).ToString(cul) + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Sun magnitude: " + Math.Round((var__main_magsun=="" ? 0 : double.Parse(var__main_magsun, cul)), 2).ToString(cul) + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Distance: " + var__main_s_d + " ly<br>" + "\r\n";
					var__main_hea = var__main_hea + "Estimated radius: " + var__main_s_r + " x Sun<br>" + "\r\n";
					var__main_hea = var__main_hea + "Mass: " + var__main_s_m + " x Sun<br>" + "\r\n";
					var__main_hea = var__main_hea + "Luminosity: " + __main_roundvalue(var__main_s_l) + " x Sun<br>" + "\r\n";
					// Dividing the effective temperature by 300 fits the "(27°C)" label, because
					// 300 - 273 = 27 under the offset used above. The result is rounded to three
					// decimals.
					var__main_hea = var__main_hea + "Equilibrium distance: " + Math.Round((0.7*(var__main_r_sol_au=="" ? 0 : double.Parse(var__main_r_sol_au, cul))*(var__main_s_r=="" ? 0 : double.Parse(var__main_s_r, cul)) * ((var__main_s_tf=="" ? 0 : double.Parse(var__main_s_tf, cul))/300*new DDouble(2))), 3).ToString(cul) + "AU (27°C)" + "\r\n";
					// The inner and outer zone bounds come from var__main_s_ri and var__main_s_ro,
					// each rounded to three decimals.
					var__main_hea = var__main_hea + "Habitable zone: " + Math.Round((var__main_s_ri=="" ? 0 : double.Parse(var__main_s_ri, cul)), 3).ToString(cul) + "-" + Math.Round((var__main_s_ro=="" ? 0 : double.Parse(var__main_s_ro, cul)), 3).ToString(cul) + " AU (100~0" + "&deg;" + "C)<br><br>" + "\r\n";
					var__main_hea = var__main_hea + "Catalog 1: " + var__main_s_c1 + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Catalog 2: " + var__main_s_c2 + "<br>" + "\r\n";
					var__main_hea = var__main_hea + "Catalog 3: " + var__main_s_c3 + "<br><br>" + "\r\n";
					
					var__main_hea = var__main_hea + "<a href=\"http://www.exoplanets.example\">created with keigai</a>" + "\r\n";
					// The note is added only while the timer's Enabled value, turned into
					// lower-case text, equals "true".
					if (__main_timerreg.Enabled.ToString(cul).ToLower(cul)=="true") {
						{
							var__main_hea = var__main_hea + "<br>" + "UNREGISTERED";
						}
					}
					var__main_hea = var__main_hea + "		        <br><br>" + "</font>]]></description>" + "\r\n";
					
					var__main_hea = var__main_hea + "			<visibility>1</visibility>" + "\r\n";
					var__main_hea = var__main_hea + "			<LookAt>" + "\r\n";
					var__main_hea = var__main_hea + "				<longitude>" + var__main_long + "</longitude>" + "\r\n";
					var__main_hea = var__main_hea + "				<latitude>" + var__main_lat + "</latitude>" + "\r\n";
					var__main_hea = var__main_hea + "				<altitude>500000</altitude>" + "\r\n";
					var__main_hea = var__main_hea + "				<range>500000</range>" + "\r\n";
					var__main_hea = var__main_hea + "				<tilt>0</tilt>" + "\r\n";
					var__main_hea = var__main_hea + "				<heading>0</heading>" + "\r\n";
					var__main_hea = var__main_hea + "				<altitudeMode>absolute</altitudeMode>" + "\r\n";
					var__main_hea = var__main_hea + "			</LookAt>" + "\r\n";
					var__main_hea = var__main_hea + "			<styleUrl>#471</styleUrl>" + "\r\n";
	 				
					var__main_hea = var__main_hea + "			<Point>" + "\r\n";
					var__main_hea = var__main_hea + "				<coordinates>" + var__main_long + "," + var__main_lat + ",0</coordinates>" + "\r\n";
					var__main_hea = var__main_hea + "			</Point>" + "\r\n";
					var__main_hea = var__main_hea + "		</Placemark>" + "\r\n";
	 
					// In all-planets mode, each placemark is written at once and var__main_hea is
					// cleared, so the footer is written on its own. Both loopCounter and
					// var__main_e advance, which makes the next __main_getdata load the next
					// record. In single mode the break leaves the placemark in var__main_hea, so
					// the footer is appended to it and both go out in one write.
					if (LCompareEqual(var__main_all, "1")) {
							((CStreamWriter)htStreams["_main_c1"]).WriteLine(var__main_hea);
						var__main_hea = "";
						loopCounter = double.Parse(var__main_e, cul)+1;
						var__main_e = loopCounter.ToString(cul);
					
					} else {
						break;
					}
				}
				
				var__main_hea = var__main_hea + "	</Folder>" + "\r\n";
				var__main_hea = var__main_hea + "</Document>" + "\r\n";
				var__main_hea = var__main_hea + "</kml>" + "\r\n";
				
				((CStreamWriter)htStreams["_main_c1"]).WriteLine(var__main_hea);
				
				// The writer is closed only after the footer, so the key is free for the next use
				// of htStreams.
				if (htStreams.Contains("_main_c1")) {
					((IStream)htStreams["_main_c1"]).Close();
					htStreams.Remove("_main_c1");
					GC.Collect();
				}
				
				// Restores the index saved before the loop and reloads that record, so the form
				// shows the planet selected before the export.
				if (LCompareEqual(var__main_all, "1")) {
					var__main_e = var__main_e1;
					__main_getdata();
					MessageBox.Show("KML file for Google Sky saved for all planets", " Keigai", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
				} else {
					MessageBox.Show("KML file for Google Sky saved for " + var__main_p_n, " Keigai", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
				}
				
				// Hides the bar and resets its width, so the next export starts from zero.
				__main_prgbar.Visible = false;
				__main_prgbar.Width = 0;
				
				__main_frmexo.Enabled = true;
				return "";
			} catch (Exception e) {
				// On failure the writer is closed and removed so the key can be added again. The
				// file may be left with only part of its content.
				if (htStreams.Contains("_main_c1")) {
					((IStream)htStreams["_main_c1"]).Close();
					htStreams.Remove("_main_c1");
				}
				__main_prgbar.Visible = false;
				__main_frmexo.Enabled = true;
				ShowError(e, "__main_generategsky");
				return "";
			}
		}
		
		// close form
		private string __main_frmexotransit_close() {
			try {
				
				// Reloads the record whose index is held in var__main_tr, so closing the transit
				// form brings the main data back to that record.
				var__main_e = var__main_tr;
				__main_getdata();
				
				return "";
			} catch (Exception e) {
				ShowError(e, "__main_frmexotransit_close");
				return "";
			}
		}
		
		// estimate star radius from magnitude, distance and color index
		private string __main_computestarradius() {
			// The result is stored in var__main_s_r and is read by the "Estimated radius" and
			// "Equilibrium distance" lines of the KML export. Nothing is returned but an empty
			// string.
			try {
				// Each intermediate value is formatted into one of these strings with cul and
				// parsed back for the next step.
				string var__main_logl = "", var__main_mbol = "", var__main_m = "", var__main_logt = "";
				
				
				// Dividing the distance in light-years by 3.2616 gives parsecs. For example, with
				// magnitude 5 and distance 32.616, the distance becomes 10, log10(1/10) = -1, 5 *
				// (-1 + 1) = 0, and the result stays 5.
				var__main_m = ((var__main_s_h=="" ? 0 : double.Parse(var__main_s_h, cul))+5*(Math.Log10(1/((var__main_s_d=="" ? 0 : double.Parse(var__main_s_d, cul))/3.2616))+1)).ToString(cul);
				// compute absolute magnitude
				var__main_mbol = (0.4*(4.83-(var__main_m=="" ? 0 : double.Parse(var__main_m, cul)))).ToString(cul);
				// compute absolute bolemtric magnitude
				var__main_logl = (10*new DDouble((var__main_mbol=="" ? 0 : double.Parse(var__main_mbol, cul)))).ToString(cul);
				// compute star luminosity from its log
				var__main_logt = ((14.551-(var__main_s_b=="" ? 0 : double.Parse(var__main_s_b, cul)))/3.684).ToString(cul);
				// compute log for star temperature
				var__main_logt = (10*new DDouble((var__main_logt=="" ? 0 : double.Parse(var__main_logt, cul)))).ToString(cul);
				// compute star temperature from its log
				var__main_s_r = Math.Round(Math.Sqrt((var__main_logl=="" ? 0 : double.Parse(var__main_logl, cul)))*(5778/(var__main_logt=="" ? 0 : double.Parse(var__main_logt, cul))*new DDouble(2)), 2).ToString(cul);
				// star radius Sun=1
				
				
				return "";
			} catch (Exception e) {
				// On any parse or math failure, var__main_s_r keeps its previous value.
				ShowError(e, "__main_computestarradius");
				return "";
			}
		}
		
		// convert degree to right acension
		private string __main_degreera(string var__main_x) {
			try {
				string var__main_hours = "", var__main_minutes = "", var__main_seconds = "", var__main_tr = "";
				
				
				// Dividing by 15 gives hours. For example, 15 degrees gives 1 hour with zero
				// fractions, which formats as 01h00m00s.
				var__main_tr = ((var__main_x=="" ? 0 : double.Parse(var__main_x, cul))/15).ToString(cul);
				
				var__main_hours = (Math.Floor((var__main_tr=="" ? 0 : double.Parse(var__main_tr, cul)))).ToString(cul);
				
				// Minutes come from the fractional part of the hours times 59.9999, and seconds
				// from the fractional part of the minutes, the same way. Each part is floored
				// before formatting.
				var__main_minutes = (((var__main_tr=="" ? 0 : double.Parse(var__main_tr, cul))-(var__main_hours=="" ? 0 : double.Parse(var__main_hours, cul)))*59.9999).ToString(cul);
				
				var__main_seconds = (((var__main_minutes=="" ? 0 : double.Parse(var__main_minutes, cul))-Math.Floor((var__main_minutes=="" ? 0 : double.Parse(var__main_minutes, cul))))*59.9999).ToString(cul);
				
					// Each part is zero-padded to two digits, as in 06h05m09s.
					return ((int)(var__main_hours=="" ? 0 : double.Parse(var__main_hours, cul))).ToString("d2", cul) + "h" +
					((int)Math.Floor((var__main_minutes=="" ? 0 : double.Parse(var__main_minutes, cul)))).ToString("d2", cul) + "m" +
					((int)Math.Floor((var__main_seconds=="" ? 0 : double.Parse(var__main_seconds, cul)))).ToString("d2", cul) + "s";
				
				
			} catch (Exception e) {
				ShowError(e, "__main_degreera");
				return "";
			}
		}
		
		// display information for latest planet discovery
		private string __main_displaylatestplanet() {
			try {
				// load information for current planet count
				__main_readcurrentcount();
				
				// Color.FromArgb(-1) is opaque white. The ?? "" turns a missing entry into empty
				// text. The first value is drawn at size 24, and the next three at size 20 along y
				// = 53.
				__main_frmpcount.drawString(__main_frmpcount.graphics, var__main_pc[0] ?? "", 24, 180, 16, 400, 400, Color.FromArgb(-1));
				
				__main_frmpcount.drawString(__main_frmpcount.graphics, var__main_pc[1] ?? "", 20, 23, 53, 400, 400, Color.FromArgb(-1));
				
				__main_frmpcount.drawString(__main_frmpcount.graphics, var__main_pc[2] ?? "", 20, 100, 53, 400, 400, Color.FromArgb(-1));
				
				__main_frmpcount.drawString(__main_frmpcount.graphics, var__main_pc[3] ?? "", 20, 188, 53, 400, 400, Color.FromArgb(-1));
				
				// The four detail lines are drawn at size 9 at x = 80, each 15 pixels below the
				// one before.
				__main_frmpcount.drawString(__main_frmpcount.graphics, "Latest: " + (var__main_pc[4] ?? ""), 9, 80, 105, 400, 400, Color.FromArgb(-1));
				// discovery
				
				__main_frmpcount.drawString(__main_frmpcount.graphics, "Distance: " + (var__main_pc[5] ?? "") + "ly", 9, 80, 120, 400, 400, Color.FromArgb(-1));
				// distance
				
				__main_frmpcount.drawString(__main_frmpcount.graphics, "Mass: " + (var__main_pc[6] ?? ""), 9, 80, 135, 400, 400, Color.FromArgb(-1));
				// mass
				
				__main_frmpcount.drawString(__main_frmpcount.graphics, "Orbit: " + (var__main_pc[7] ?? "") + " days", 9, 80, 150, 400, 400, Color.FromArgb(-1));
				// orbit
				
				
				// has computed image
				if (File.Exists(Path.Combine(b4pdir, "lpcur.jpg"))) {
					
					// The picture is replaced only when lpcur.jpg is present in b4pdir; otherwise
					// the previous image stays.
					__main_imgpc.MyBitmap = Other.GetBitmapFromString("lpcur.jpg");
				}
				return "";
			} catch (Exception e) {
				ShowError(e, "__main_displaylatestplanet");
				return "";
			}
		}
		
		// show list of exoplanets
		private string __main_buttview_click() {
			try {
				// Opens the list form. Nothing is reloaded here.
				__main_frmexolist.show();
				
				return "";
			} catch (Exception e) {
				ShowError(e, "__main_buttview_click");
				return "";
			}
		}
		
		// convert any angle to 360 degree equivalent
		private string __main_ang(string var__main_x) {
			try {
				// Subtracts whole turns of 360, using Math.Floor, so the result falls in [0, 360).
				// For example, 725 gives 5, and -30 gives -30 - (-1 * 360) = 330.
				return ((var__main_x=="" ? 0 : double.Parse(var__main_x, cul))-Math.Floor(((var__main_x=="" ? 0 : double.Parse(var__main_x, cul))/360))*360).ToString(cul);
				
			} catch (Exception e) {
				ShowError(e, "__main_ang");
				return "";
			}
		}
		
		// check for new id in database
		private string __main_getnewdbindex() {
			// Takes the first grid column's value in the table row at the combo box's selected
			// index as the new record index. This relies on the combo items being in the same
			// order as the table rows.
			try {
				// load id
				var__main_e = (string)__main_tbltr.GetCell(__main_tbltr.TableStyles[0].GridColumnStyles[0].MappingName, __main_cmbtransit.SelectedIndex, true);
				
				// load data
				__main_getdata();
				
					return "";
				
				
			} catch (Exception e) {
				ShowError(e, "__main_getnewdbindex");
				return "";
			}
		}
		
		// load current count
		private string __main_readcurrentcount() {
			try {
				
				// If lpcur.ini is missing, var__main_pc keeps whatever it held before.
				if (File.Exists(Path.Combine(b4pdir, "lpcur.ini"))) {
					{
						// Uses the same "_main_c1" key as the KML export, so the reader is closed
						// and removed right after one read.
						htStreams.Add("_main_c1", new CStreamReader(Path.Combine(b4pdir, "lpcur.ini"), Encoding.UTF8));
						// Only the first line is read and split on commas, so "a,b,c" gives three
						// entries. An empty file gives a single entry holding the end-of-file
						// marker text.
						var__main_pc = ((((CStreamReader)htStreams["_main_c1"]).ReadLine()) ?? "@eof@").Split(",".ToCharArray());
						
						if (htStreams.Contains("_main_c1")) {
							((IStream)htStreams["_main_c1"]).Close();
							htStreams.Remove("_main_c1");
							GC.Collect();
						}
					}
				}
				
				
				return "";
			} catch (Exception e) {
				ShowError(e, "__main_readcurrentcount");
				return "";
			}
		}
		
		// onchange event
		private string __main_numexofov_valuechanged() {
			try {
				// The view is redrawn first. The label then shows the field value times
				// var__main_rv_s divided by var__main_rad, with three decimals: for example, 2 *
				// 10 / 4 shows as 5.000AU.
				__main_drawview();
				// refresh view
				
				__main_labauwide.Text = ((double)__main_numexofov.Value * (var__main_rv_s=="" ? 0 : double.Parse(var__main_rv_s, cul)) / (var__main_rad=="" ? 0 : double.Parse(var__main_rad, cul))).ToString("n3", cul)
					 + "AU";
				
				return "";
				
			} catch (Exception e) {
				ShowError(e, "__main_numexofov_valuechanged");
				return "";
			}
		}

	}
}
