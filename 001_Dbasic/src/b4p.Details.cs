/*
 * Fills a two-column detail list with either planet or star data, derives orbital and thermal
 * values, and handles several menu and button events of the exoplanet view. Numbers live as
 * strings in shared fields and are parsed with cul, where an empty string counts as 0, and derived
 * results are written back as strings. Each method catches any exception, reports it through
 * ShowError with its own name and returns "". The two detail views reuse the var__main_data array
 * as the row buffer, setting both cells before each AddRow, and switch the menu so the item for
 * the view now shown is disabled.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Dbasic.EnhancedControls;
using talleVex.talleVex;

namespace Dbasic {
    public partial class b4p {

        /// <summary>
        /// The planet menu item only redraws the planet view, and the return value is always ""
        /// whether or not __main_showplanetdata failed.
        /// </summary>
        string __main_mnuswitchplanet_click() {
            try {
                __main_showplanetdata();
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_mnuswitchplanet_click");
                return "";
            }
        }

        /// <summary>
        /// Rebuilds the planet list from scratch: it clears the list, runs the three calculation
        /// helpers, then adds fixed rows in display order. The temperature row reads
        /// var__main_tem_a and var__main_tem_p, which __main_equilibrium sets, so that call has to
        /// stay before the rows are built. A parse failure stops the method at that row, leaving
        /// the rows added so far and the menu items unchanged.
        /// </summary>
        string __main_showplanetdata() {
            string result = "";
            try {
                __main_labdetails.Text = " Planet " + var__main_p_n;
                // Clearing first keeps rows of the previous star or planet view from piling up
                // under the new ones.
                __main_lv2.RemoveAllRows();
                __main_physparam();
                __main_orbitgravity();
                __main_equilibrium();
                ((string[])var__main_data)[0] = "Jupiter masses";
                ((string[])var__main_data)[1] = var__main_p_m;
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Doppler velocity";
                ((string[])var__main_data)[1] = var__main_p_v + " m/s";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Equilibrium temperature";
                ((string[])var__main_data)[1] = Math.Round((var__main_tem_a == "" ? 0 : double.Parse(var__main_tem_a, cul)) - 273, 0).ToString(cul) + " to " + Math.Round((var__main_tem_p == "" ? 0 : double.Parse(var__main_tem_p, cul)) - 273, 0).ToString(cul) + "°C (A=0.5)";
                // The temperature cell turns the Kelvin strings into °C by subtracting 273 and
                // rounding to whole degrees, with the aphelion value first: 250.4 becomes -22.6
                // and shows as -23. The "(A=0.5)" label is fixed text here, so it has to match the
                // albedo set in __main_equilibrium.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Orbital period";
                ((string[])var__main_data)[1] = var__main_p_p + " days";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Orbit eccentricity";
                ((string[])var__main_data)[1] = var__main_p_e;
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Semi-major axis";
                ((string[])var__main_data)[1] = var__main_p_a + " AU";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "";
                ((string[])var__main_data)[1] = Math.Round(((var__main_p_a == "" ? 0 : double.Parse(var__main_p_a, cul)) * (var__main_au == "" ? 0 : double.Parse(var__main_au, cul)) / ((var__main_r_sol == "" ? 0 : double.Parse(var__main_r_sol, cul)) * (var__main_s_r == "" ? 0 : double.Parse(var__main_s_r, cul)))), 2).ToString(cul) + " star radii";
                // The unlabeled row restates the semi-major axis in star radii as a * au / (r_sol
                // * s_r), so if a * au is 10 times r_sol * s_r the cell shows 10. An empty star
                // radius makes the divisor 0, which yields a non-finite double rather than an
                // exception.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Perihelion distance";
                ((string[])var__main_data)[1] = Math.Round((var__main_p_a == "" ? 0 : double.Parse(var__main_p_a, cul)) * (1 - (var__main_p_e == "" ? 0 : double.Parse(var__main_p_e, cul))), 4).ToString(cul) + " AU";
                // Perihelion is a * (1 - e), rounded to 4 places: a = 1 and e = 0.2 give 0.8 AU,
                // and the aphelion row below gives 1.2 AU.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Aphelion distance";
                ((string[])var__main_data)[1] = Math.Round((var__main_p_a == "" ? 0 : double.Parse(var__main_p_a, cul)) * (1 + (var__main_p_e == "" ? 0 : double.Parse(var__main_p_e, cul))), 4).ToString(cul) + " AU";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Orbit length";
                ((string[])var__main_data)[1] = ((var__main_p_vl == "" ? 0 : double.Parse(var__main_p_vl, cul)) / 1000000).ToString("n2", cul) + " mio km";
                // Orbit length is divided by 1,000,000 and formatted "n2", which adds the group
                // separators of cul and two decimals: 940000000 shows as 940.00.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Perihelion orbit speed";
                ((string[])var__main_data)[1] = Math.Round((var__main_p_vp == "" ? 0 : double.Parse(var__main_p_vp, cul)), 1).ToString(cul) + " km/s";
                // The three speed rows only round the stored values to one decimal and do not
                // recompute them.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Aphelion orbit speed";
                ((string[])var__main_data)[1] = Math.Round((var__main_p_va == "" ? 0 : double.Parse(var__main_p_va, cul)), 1).ToString(cul) + " km/s";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Mean orbit speed";
                ((string[])var__main_data)[1] = Math.Round((var__main_p_vm == "" ? 0 : double.Parse(var__main_p_vm, cul)), 1).ToString(cul) + " km/s";
                __main_lv2.AddRow((string[])var__main_data);
                // Only the minimum value picks the unit, and the maximum is scaled the same way.
                // Below 1, both are multiplied by 60 and shown as arc seconds. Below 60, they are
                // shown unchanged as arc minutes. Otherwise they are divided by 60 and shown in
                // degrees. For example, 0.5 shows 30 arc sec, 30 stays 30 arc min and 120 becomes
                // 2°.
                if((var__main_rad_sol_min == "" ? 0 : double.Parse(var__main_rad_sol_min, cul)) < 1) {
                    ((string[])var__main_data)[0] = "Host star size";
                    ((string[])var__main_data)[1] = Math.Round(((var__main_rad_sol_min == "" ? 0 : double.Parse(var__main_rad_sol_min, cul)) * 60), 2).ToString(cul) + "-" + Math.Round(((var__main_rad_sol_max == "" ? 0 : double.Parse(var__main_rad_sol_max, cul)) * 60), 2).ToString(cul) + " arc sec";
                    __main_lv2.AddRow((string[])var__main_data);
                }
                else if((var__main_rad_sol_min == "" ? 0 : double.Parse(var__main_rad_sol_min, cul)) < 60) {
                    ((string[])var__main_data)[0] = "Host star size";
                    ((string[])var__main_data)[1] = Math.Round((var__main_rad_sol_min == "" ? 0 : double.Parse(var__main_rad_sol_min, cul)), 2).ToString(cul) + "-" + Math.Round((var__main_rad_sol_max == "" ? 0 : double.Parse(var__main_rad_sol_max, cul)), 2).ToString(cul) + " arc min";
                    __main_lv2.AddRow((string[])var__main_data);
                }
                else {
                    ((string[])var__main_data)[0] = "Host star size";
                    ((string[])var__main_data)[1] = Math.Round(((var__main_rad_sol_min == "" ? 0 : double.Parse(var__main_rad_sol_min, cul)) / 60), 2).ToString(cul) + "-" + Math.Round(((var__main_rad_sol_max == "" ? 0 : double.Parse(var__main_rad_sol_max, cul)) / 60), 2).ToString(cul) + "°";
                    __main_lv2.AddRow((string[])var__main_data);
                }
                // With the planet view shown, its own menu item is disabled and the star item
                // enabled, and __main_showstardata sets the opposite pair.
                __main_mnuswitchstar.Enabled = true;
                __main_mnuswitchplanet.Enabled = false;
                __main_mnuswitchunits.Enabled = true;
                result = "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_showplanetdata");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Returns the local UTC offset of the current time with the colon replaced by a dot, so
        /// +02:00 becomes "+02.00", and also keeps it in var__main_zt. The shared timeFormat holds
        /// "zzz" only for this call and is then set to "HH:mm:ss", which other code sees
        /// afterwards.
        /// </summary>
        string __main_gettimezone() {
            string result;
            try {
                timeFormat = "zzz";
                var__main_zt = new DateTime((long)(((double)DateTime.Now.Ticks))).ToString(timeFormat, cul).Replace(":", ".");
                timeFormat = "HH:mm:ss";
                result = var__main_zt;
            }
            catch(Exception ex) {
                ShowError(ex, "__main_gettimezone");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// The units menu item only delegates to __main_showunitsdata and always returns "".
        /// </summary>
        string __main_mnuswitchunits_click() {
            try {
                __main_showunitsdata();
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_mnuswitchunits_click");
                return "";
            }
        }

        /// <summary>
        /// Prepares the view form before showing it. The same color goes to foreBrush and
        /// transColor, the fore layer is enabled, __main_numexofov gets a minimum and step of 5,
        /// and planet.gif is drawn at (0, 200) on the fore graphics. __main_buttexosemi_click runs
        /// before show(), so its work is done before the form appears.
        /// </summary>
        string __main_buttexoview_click() {
            try {
                foreBrush.Color = transColor = Color.FromArgb(-16777216);
                __main_frmview.ForeLayer = true;
                __main_numexofov.Minimum = 5;
                __main_numexofov.Increment = 5;
                __main_frmview.drawImage(__main_frmview.foreGraphics, Other.GetBitmapFromString("planet.gif"), 0, 200);
                __main_buttexosemi_click();
                __main_frmview.show();
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_buttexoview_click");
                return "";
            }
        }

        /// <summary>
        /// Writes the two equilibrium temperatures into var__main_tem_a and var__main_tem_p for a
        /// fixed albedo of "0.5", and returns that albedo string rather than a temperature. The two
        /// results differ only in the orbit distance used. __main_showplanetdata ignores the return
        /// value and reads the fields.
        /// </summary>
        string __main_equilibrium() {
            string var__main_albedo = "";
            string var__main_sfcst = "";
            string result;
            try {
                // Changing this albedo also requires changing the "(A=0.5)" text in the planet
                // temperature row, since that label is not derived from it.
                var__main_albedo = "0.5";
                // Factor (1 - albedo)^0.25 / 1.414. With albedo 0.5 this is 0.5^0.25 / 1.414, about
                // 0.595. It is stored as a string and parsed again in the next two lines.
                var__main_sfcst = ((1 - (var__main_albedo == "" ? 0 : double.Parse(var__main_albedo, cul))) * new DDouble(0.25) / 1.414).ToString(cul);
                // Aphelion temperature uses distance a*(1+e). The expression is sfcst *
                // (R_star*r_sol_au / (a*(1+e)))^0.5 * Teff, that is Teff * (R/2a)^0.5 *
                // (1 - albedo)^0.25. An empty semi-major axis parses as 0
                // and makes the divisor 0, so the result comes out as Infinity rather than
                // throwing.
                var__main_tem_a = ((var__main_sfcst == "" ? 0 : double.Parse(var__main_sfcst, cul)) * ((var__main_s_r == "" ? 0 : double.Parse(var__main_s_r, cul)) * (var__main_r_sol_au == "" ? 0 : double.Parse(var__main_r_sol_au, cul)) / ((var__main_p_a == "" ? 0 : double.Parse(var__main_p_a, cul)) * (1 + (var__main_p_e == "" ? 0 : double.Parse(var__main_p_e, cul)))) * new DDouble(0.5)) * (var__main_s_tf == "" ? 0 : double.Parse(var__main_s_tf, cul))).ToString(cul);
                // The perihelion version is the same expression with 1 - e in the divisor, so an
                // eccentricity of exactly 1 also makes the divisor 0.
                var__main_tem_p = ((var__main_sfcst == "" ? 0 : double.Parse(var__main_sfcst, cul)) * ((var__main_s_r == "" ? 0 : double.Parse(var__main_s_r, cul)) * (var__main_r_sol_au == "" ? 0 : double.Parse(var__main_r_sol_au, cul)) / ((var__main_p_a == "" ? 0 : double.Parse(var__main_p_a, cul)) * (1 - (var__main_p_e == "" ? 0 : double.Parse(var__main_p_e, cul)))) * new DDouble(0.5)) * (var__main_s_tf == "" ? 0 : double.Parse(var__main_s_tf, cul))).ToString(cul);
                result = var__main_albedo;
            }
            catch(Exception ex) {
                ShowError(ex, "__main_equilibrium");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Only opens the location form; nothing is computed here.
        /// </summary>
        string __main_mnulocation_click() {
            try {
                __main_frmlocation.show();
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_mnulocation_click");
                return "";
            }
        }

        /// <summary>
        /// Wraps a value into the range 0 to below 24 by subtracting whole multiples of 24. 27.5
        /// gives 3.5, and -2 gives 22 because Math.Floor rounds -2/24 down to -1. An empty string
        /// gives 0.
        /// </summary>
        string __main_hrs(string var__main_x) {
            string result;
            try {
                result = (((var__main_x == "" ? 0 : double.Parse(var__main_x, cul))) - Math.Floor(((double)((var__main_x == "" ? 0 : double.Parse(var__main_x, cul)) / 24))) * 24).ToString(cul);
            }
            catch(Exception ex) {
                ShowError(ex, "__main_hrs");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Rounds to about three significant figures: 0.0123 becomes 0.0123 (5 places) and 5.678
        /// becomes 5.68. Values of 100 or more are rounded to whole numbers. Every negative value
        /// takes the first branch and is rounded to 9 places.
        /// </summary>
        string __main_roundvalue(string var__main_para) {
            string result;
            try {
                // Every test parses the string again, so a non-numeric string throws in this first
                // test and the caller gets "" after ShowError. Zero takes this branch and comes
                // back as "0".
                if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 0.000001) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 9).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 0.00001) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 8).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 0.0001) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 7).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 0.001) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 6).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 0.01) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 5).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 0.1) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 4).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 1) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 3).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 10) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 2).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 100) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 1).ToString(cul);
                }
                else if((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)) < 1000) {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 0).ToString(cul);
                }
                else {
                    result = Math.Round((var__main_para == "" ? 0 : double.Parse(var__main_para, cul)), 0).ToString(cul);
                }
            }
            catch(Exception ex) {
                ShowError(ex, "__main_roundvalue");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Maps a one-letter spectral class A, F, G, K or M to an opaque RGB color and returns it
        /// as the ARGB integer in text. The match is exact and case-sensitive, so "G2V", "g" or any
        /// other letter gives "".
        /// </summary>
        string __main_getspectralcolor(string var__main_x) {
            string var__main_spcolor = "";
            bool found;
            string spectralClass, result;
            try {
                found = false;
                spectralClass = var__main_x;
                while(true) {
                    if(spectralClass == "A") {
                        var__main_spcolor = Color.FromArgb(150, 200, 250).ToArgb().ToString(cul);
                        found = true;
                    }
                    else if(spectralClass == "F") {
                        var__main_spcolor = Color.FromArgb(250, 250, 220).ToArgb().ToString(cul);
                        found = true;
                    }
                    else if(spectralClass == "G") {
                        var__main_spcolor = Color.FromArgb(250, 250, 150).ToArgb().ToString(cul);
                        found = true;
                    }
                    else if(spectralClass == "K") {
                        var__main_spcolor = Color.FromArgb(250, 215, 150).ToArgb().ToString(cul);
                        found = true;
                    }
                    else if(spectralClass == "M") {
                        var__main_spcolor = Color.FromArgb(250, 125, 100).ToArgb().ToString(cul);
                        found = true;
                    }
                    // The loop runs at most twice. An empty class is replaced by "0", which
                    // matches no branch, so the second pass also ends with "" and breaks.
                    if((found == false) && (spectralClass == "")) {
                        spectralClass = "0";
                        continue;
                    }
                    break;
                }
                result = var__main_spcolor;
            }
            catch(Exception ex) {
                ShowError(ex, "__main_getspectralcolor");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Passes the axis label, title, unit text, a "1" argument and a color given as an ARGB
        /// integer string to __main_plotmass. The period button below makes the same call with its
        /// own values.
        /// </summary>
        string __main_buttgsma_click() {
            try {
                __main_plotmass("SMA [AU]", " SMA Distribution", "AU", "1", "-16776961");
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_buttgsma_click");
                return "";
            }
        }

        /// <summary>
        /// Each click flips the panel's visibility, so two clicks restore the previous state.
        /// </summary>
        string __main_buttswapimage_click() {
            string result;
            try {
                __main_pantrdata.Visible = !__main_pantrdata.Visible;
                result = "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_buttswapimage_click");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Computes -0.0057755 * r_sun times a sum of sine and cosine products of var__main_l_sun,
        /// var__main_ep, var__main_exo_ra and var__main_exo_de, and only returns it. var__main_est
        /// is local, so no field changes. The angles go straight into Math.Sin and Math.Cos, so
        /// they must already be in radians. With l_sun, exo_ra and exo_de all 0 the bracket is 1
        /// and the result is -0.0057755 * r_sun.
        /// </summary>
        string __main_hjd2jd() {
            string var__main_est = "";
            string result;
            try {
                var__main_est = ((-(0.0057755) * (var__main_r_sun == "" ? 0 : double.Parse(var__main_r_sun, cul)) * (Math.Cos((var__main_l_sun == "" ? 0 : double.Parse(var__main_l_sun, cul))) * Math.Cos((var__main_exo_ra == "" ? 0 : double.Parse(var__main_exo_ra, cul))) * Math.Cos((var__main_exo_de == "" ? 0 : double.Parse(var__main_exo_de, cul))) + Math.Sin((var__main_l_sun == "" ? 0 : double.Parse(var__main_l_sun, cul))) * (Math.Sin((var__main_ep == "" ? 0 : double.Parse(var__main_ep, cul))) * Math.Sin((var__main_exo_de == "" ? 0 : double.Parse(var__main_exo_de, cul))) + Math.Cos((var__main_ep == "" ? 0 : double.Parse(var__main_ep, cul))) * Math.Cos((var__main_exo_de == "" ? 0 : double.Parse(var__main_exo_de, cul))) * Math.Sin((var__main_exo_ra == "" ? 0 : double.Parse(var__main_exo_ra, cul))))))).ToString(cul);
                result = var__main_est;
            }
            catch(Exception ex) {
                ShowError(ex, "__main_hjd2jd");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Rebuilds the star list the same way as the planet view: clear, run __main_physparam,
        /// then add fixed rows. Luminosity goes through __main_roundvalue, so 0.004567 shows as
        /// 0.00457 x Sun, while several other cells show the stored strings as they are.
        /// </summary>
        string __main_showstardata() {
            string result;
            try {
                __main_labdetails.Text = " Star " + var__main_s_n + " - " + var__main_s_pl + " planet(s)";
                __main_lv2.RemoveAllRows();
                __main_physparam();
                ((string[])var__main_data)[0] = "Constellation";
                ((string[])var__main_data)[1] = var__main_s_c;
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Right ascension";
                ((string[])var__main_data)[1] = var__main_s_ra;
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Declination";
                ((string[])var__main_data)[1] = var__main_s_de;
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Sun masses";
                ((string[])var__main_data)[1] = var__main_s_m;
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Distance";
                ((string[])var__main_data)[1] = var__main_s_d + " ly (" + Math.Round((var__main_s_d == "" ? 0 : double.Parse(var__main_s_d, cul)) / 3.2615, 1).ToString(cul) + "pc)";
                // The distance is divided by 3.2615 and rounded to one decimal for the pc figure,
                // so 32.6 ly shows as "32.6 ly (10pc)".
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Vis/abs magnitude";
                ((string[])var__main_data)[1] = var__main_s_h + "/" + Math.Round(var__main_s_ab == "" ? 0 : double.Parse(var__main_s_ab, cul), 2).ToString(cul);
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Luminosity";
                ((string[])var__main_data)[1] = __main_roundvalue(var__main_s_l) + " x Sun";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Estimated radius";
                ((string[])var__main_data)[1] = var__main_s_r + " x Sun";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Spectral class";
                ((string[])var__main_data)[1] = var__main_s_sp + " (B-V " + var__main_s_b + ")";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Eff temperature";
                ((string[])var__main_data)[1] = var__main_s_tf + "°K";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Equilibrium distance";
                ((string[])var__main_data)[1] = Math.Round(var__main_s_rm == "" ? 0 : double.Parse(var__main_s_rm, cul), 3).ToString(cul) + "AU (27°C)";
                // The two distance rows round the stored AU values to three places, and the
                // temperatures in their labels are fixed text.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Habitable zone";
                ((string[])var__main_data)[1] = Math.Round(var__main_s_ri == "" ? 0 : double.Parse(var__main_s_ri, cul), 3).ToString(cul) + "-" + Math.Round(var__main_s_ro == "" ? 0 : double.Parse(var__main_s_ro, cul), 3).ToString(cul) + " AU (100~0°C)";
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Catalog 1";
                ((string[])var__main_data)[1] = __main_lv1.Cellget("Catalog 1", (int)(var__main_e == "" ? 0 : double.Parse(var__main_e, cul)));
                // Catalog cells are read from __main_lv1 by column name at row var__main_e, which
                // is parsed and cast to int. A value like "3" selects row 3, and any fraction is
                // truncated.
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Catalog 2";
                ((string[])var__main_data)[1] = __main_lv1.Cellget("Catalog 2", (int)(var__main_e == "" ? 0 : double.Parse(var__main_e, cul)));
                __main_lv2.AddRow((string[])var__main_data);
                ((string[])var__main_data)[0] = "Catalog 3";
                ((string[])var__main_data)[1] = __main_lv1.Cellget("Catalog 3", (int)(var__main_e == "" ? 0 : double.Parse(var__main_e, cul)));
                __main_lv2.AddRow((string[])var__main_data);
                // With the star view shown, its menu item is disabled and the planet item enabled,
                // the reverse of __main_showplanetdata.
                __main_mnuswitchstar.Enabled = false;
                __main_mnuswitchplanet.Enabled = true;
                __main_mnuswitchunits.Enabled = true;
                result = "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_showstardata");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Reduces a value into the range 0 to below var__main_pi2 by removing whole multiples of
        /// it. With var__main_pi2 at 10, 23 gives 3 and -4 gives 6. An empty var__main_pi2 makes
        /// the division by 0 and the result NaN.
        /// </summary>
        string __main_pai(string var__main_x) {
            string result;
            try {
                result = ((var__main_x == "" ? 0 : double.Parse(var__main_x, cul)) - Math.Floor(((var__main_x == "" ? 0 : double.Parse(var__main_x, cul)) / (var__main_pi2 == "" ? 0 : double.Parse(var__main_pi2, cul)))) * (var__main_pi2 == "" ? 0 : double.Parse(var__main_pi2, cul))).ToString(cul);
            }
            catch(Exception ex) {
                ShowError(ex, "__main_pai");
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Closing this form ends the program through __main_exitprogram.
        /// </summary>
        string __main_frmexo_close() {
            try {
                __main_exitprogram();
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_frmexo_close");
                return "";
            }
        }

        /// <summary>
        /// Makes the same plot call as the SMA button, with the period label, title, unit text and
        /// color.
        /// </summary>
        string __main_buttgperiod_click() {
            try {
                __main_plotmass("Period [d]", " Period Distribution", "yr", "1", "-16743936");
                return "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_buttgperiod_click");
                return "";
            }
        }

        /// <summary>
        /// Steps var__main_e back by one and stops at 0: from "1" it goes to "0", and from "0" it
        /// goes to "-1" and is reset to "0". It then runs __main_getdata and __main_drawimage in
        /// that order, and builds the save menu text from var__main_p_n after they run.
        /// </summary>
        string __main_buttprev_click() {
            string result;
            try {
                var__main_e = (((var__main_e == "" ? 0 : double.Parse(var__main_e, cul))) - 1).ToString(cul);
                if(LCompareEqual(var__main_e, (-1d).ToString(cul))) {
                    var__main_e = "0";
                }
                __main_getdata();
                __main_drawimage();
                __main_mnusavegskyplacemark.Text = "Save [" + var__main_p_n + "] for GSky";
                result = "";
            }
            catch(Exception ex) {
                ShowError(ex, "__main_buttprev_click");
                result = "";
            }
            return result;
        }
    }
}
