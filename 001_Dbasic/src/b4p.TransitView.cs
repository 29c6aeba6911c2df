/*
 * Draws a transit diagram of a planet across its star and handles several other events and helpers
 * of the same form: a repeating reminder box, hours-to-hh:mm text, saving the location controls,
 * altitude/azimuth/airmass text, the Sun's position, and stepping to the next record. Every number
 * lives in a shared string field (var__main_*) that is parsed with the invariant culture, with an
 * empty string read as 0, and written back with ToString(cul), so methods pass data through these
 * fields rather than through parameters. __main_addaltitude needs __main_juliandate and
 * __main_azimuth to fill var__main_ho and var__main_az before it reads them. Exceptions in each
 * method go to ShowError with the method's own name, and the event handlers always return an empty
 * string.
 */
namespace Dbasic
{
public partial class b4p
{
    /// <summary>
    /// Every Parse and ToString in this class uses this culture, so the string-held numbers always
    /// use '.' as the decimal separator whatever the device locale is, and a value written with it
    /// parses back unchanged.
    /// </summary>
    public static System.Globalization.CultureInfo cul = System.Globalization.CultureInfo.InvariantCulture;
    string __main_butttransitview_click()
    {
        string result = "";
        // The three drawing sizes are stored as strings like the shared fields and parsed again at
        // each use.
        string planetRadius = "";
        string planetOffset = "";
        string starRadius = "";
        try
        {
            // Scale factor 50: a star radius of 1 (in the units held by s_rd) is drawn 50 pixels
            // wide on each side, so s_rd = 1.2 gives a 120 px wide disc. starRadius is the drawn
            // star radius in pixels.
            starRadius = (((var__main_s_rd) == "" ? 0 : double.Parse(var__main_s_rd, cul)) * 50).ToString(cul);
            // Vertical offset of the planet from the star centre: star pixel radius times
            // cos(inclination). The inclination is held in degrees and divided by var__main_rad to
            // turn it into radians, so at 90° the planet crosses the centre and at 85° with
            // starRadius = 60 it sits about 5 px below.
            planetOffset = (((starRadius) == "" ? 0 : double.Parse(starRadius, cul)) * System.Math.Cos(((var__main_p_in) == "" ? 0 : double.Parse(var__main_p_in, cul)) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            // Planet radius in pixels on the same scale as the star: the planet's size (p_rd times
            // r_jup) is divided by r_sol to express it in the units of s_rd, then multiplied by
            // 50. Example: if p_rd * r_jup is one tenth of r_sol, the disc has a radius of 5 px.
            planetRadius = (50 / ((var__main_r_sol) == "" ? 0 : double.Parse(var__main_r_sol, cul)) * ((var__main_p_rd) == "" ? 0 : double.Parse(var__main_p_rd, cul)) * ((var__main_r_jup) == "" ? 0 : double.Parse(var__main_r_jup, cul))).ToString(cul);
            __main_labview.Text = " Transit View of " + var__main_p_n;
            // Called with the corners 0,0 and 240,270 in opaque black before anything else is
            // drawn, so the star, planet and text are painted over it.
            __main_frmtransitview.line(__main_frmtransitview.graphics, 0, 0, 240, 270, System.Drawing.Color.FromArgb(-16777216), true, true);
            // The star picture is chosen by the first character of var__main_s_sp ("star-" + that
            // character + ".jpg") and stretched into a square centred at (120,130). Example: with
            // starRadius = 60 the box runs from (60,70) to (180,190).
            __main_frmtransitview.drawImage(__main_frmtransitview.graphics, Other.GetBitmapFromString("star-" + Other.SubString(var__main_s_sp, 0, 1) + ".jpg"), (int)(120 - ((starRadius) == "" ? 0 : double.Parse(starRadius, cul))), (int)(130 - ((starRadius) == "" ? 0 : double.Parse(starRadius, cul))), (int)(120 + ((starRadius) == "" ? 0 : double.Parse(starRadius, cul))), (int)(130 + ((starRadius) == "" ? 0 : double.Parse(starRadius, cul))));
            // The planet is drawn as a filled, nearly black disc centred horizontally on the star
            // (x = 120) and shifted down by the impact offset planetOffset.
            __main_frmtransitview.circle(__main_frmtransitview.graphics, 120, (int)(130 + ((planetOffset) == "" ? 0 : double.Parse(planetOffset, cul))), (int)((planetRadius) == "" ? 0 : double.Parse(planetRadius, cul)), System.Drawing.Color.FromArgb(4, 4, 4), true);
            // Header text in white (ARGB -1) sits in two columns, x = 5 and x = 155, on rows 23
            // and 36. Every text call passes the same 8, 400, 400 arguments. The duration string
            // comes from __main_min2time applied to var__main_p_td.
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "Duration: " + __main_min2time(var__main_p_td), 8, 5, 23, 400, 400, System.Drawing.Color.FromArgb(-1));
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "Inclination: " + var__main_p_in + "°", 8, 5, 36, 400, 400, System.Drawing.Color.FromArgb(-1));
            // The depth shown is (planet radius / star radius) squared times 100, the share of the
            // star's disc that the planet covers. Example: ratio 0.1 gives 1%.
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "Depth: " + System.Math.Round(((var__main_p_rd) == "" ? 0 : double.Parse(var__main_p_rd, cul)) * ((var__main_r_jup) == "" ? 0 : double.Parse(var__main_r_jup, cul)) / (((var__main_s_rd) == "" ? 0 : double.Parse(var__main_s_rd, cul)) * ((var__main_r_sol) == "" ? 0 : double.Parse(var__main_r_sol, cul))) * new DDouble(2) * 100, 3).ToString(cul) + "%", 8, 155, 23, 400, 400, System.Drawing.Color.FromArgb(-1));
            // Geom is the star's radius (s_rd times r_sol_au) divided by p_a, as a percentage
            // rounded to three decimals. Example: a product of 0.005 and p_a = 0.05 shows "Geom:
            // 10%".
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "Geom: " + System.Math.Round(((var__main_r_sol_au) == "" ? 0 : double.Parse(var__main_r_sol_au, cul)) * ((var__main_s_rd) == "" ? 0 : double.Parse(var__main_s_rd, cul)) / ((var__main_p_a) == "" ? 0 : double.Parse(var__main_p_a, cul)) * 100, 3).ToString(cul) + "%", 8, 155, 36, 400, 400, System.Drawing.Color.FromArgb(-1));
            // The planet block fills the lower left at x = 5, with rows 209 to 248 spaced 13 px
            // apart.
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "PLANET", 8, 5, 209, 400, 400, System.Drawing.Color.FromArgb(-1));
            // "n0" rounds to whole numbers and, with the invariant culture, groups thousands with
            // commas, so 71492.3 prints as "r = 71,492km".
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "r = " + (((var__main_p_rd) == "" ? 0 : double.Parse(var__main_p_rd, cul)) * ((var__main_r_jup) == "" ? 0 : double.Parse(var__main_r_jup, cul))).ToString("n0", cul) + "km", 8, 5, 222, 400, 400, System.Drawing.Color.FromArgb(-1));
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "M = " + var__main_p_m + "Mj", 8, 5, 235, 400, 400, System.Drawing.Color.FromArgb(-1));
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "P = " + var__main_pe + "d", 8, 5, 248, 400, 400, System.Drawing.Color.FromArgb(-1));
            // The star block starts one row lower, at 222 on x = 140, so its last line lands on
            // row 248 like the planet block's.
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "STAR", 8, 140, 222, 400, 400, System.Drawing.Color.FromArgb(-1));
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "r = " + (((var__main_s_rd) == "" ? 0 : double.Parse(var__main_s_rd, cul)) * ((var__main_r_sol) == "" ? 0 : double.Parse(var__main_r_sol, cul))).ToString("n0", cul) + "km", 8, 140, 235, 400, 400, System.Drawing.Color.FromArgb(-1));
            __main_frmtransitview.drawString(__main_frmtransitview.graphics, "M = " + var__main_s_m + "Ms", 8, 140, 248, 400, 400, System.Drawing.Color.FromArgb(-1));
            // Both the brush colour and transColor get the same black used for the background, and
            // this happens before the foreground layer is switched on and the form is shown.
            foreBrush.Color = transColor = System.Drawing.Color.FromArgb(-16777216);
            __main_frmtransitview.ForeLayer = true;
            __main_frmtransitview.show();
            result = "";
        }
        catch (System.Exception e) {
            // The error is reported here and not rethrown; anything already drawn before the
            // failure stays on the form's graphics.
            ShowError(e, "__main_butttransitview_click");
            result = "";
        }
        return result;
    }
    string __main_timerreg_tick()
    {
        string result;
        try
        {
            // The timer is stopped while the modal message box is open so that further ticks
            // cannot stack more boxes; the Show result is converted to a string and discarded.
            __main_timerreg.Enabled = bool.Parse("false".ToLower(cul));
            System.Windows.Forms.MessageBox.Show("Please register Keigai.\r\nhttp://www.keigai-register.example/pocket/keigai.html", " Unregistered Software", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1).ToString(cul);
            // The timer is started again only after the box is dismissed, so the reminder keeps
            // coming back at the timer's interval.
            __main_timerreg.Enabled = bool.Parse("true".ToLower(cul));
            result = "";
        }
        catch (System.Exception e) {
            ShowError(e, "__main_timerreg_tick");
            result = "";
        }
        return result;
    }
    /// <summary>
    /// Turns a decimal number of hours into "hh:mm". Minutes are truncated, not rounded. Examples:
    /// 2.75 gives "02:45", 1.9999 gives "01:59", and an empty input gives "00:00".
    /// </summary>
    string __main_hours2hhmm(string var__main_x)
    {
        string result = "";
        string hours = "";
        string minutes = "";
        try
        {
            // Math.Floor rounds negative input downward, so -1.5 gives hours -2 and minutes 30,
            // and the result is "-02:30".
            hours = System.Math.Floor(((var__main_x) == "" ? 0 : double.Parse(var__main_x, cul))).ToString(cul);
            // The fractional part of the hours times 60. Example: 2.75 - 2 = 0.75, which gives 45.
            minutes = ((((var__main_x) == "" ? 0 : double.Parse(var__main_x, cul)) - ((hours) == "" ? 0 : double.Parse(hours, cul))) * 60).ToString(cul);
            // Both parts are zero-padded to two digits.
            result = ((int)((hours) == "" ? 0 : double.Parse(hours, cul))).ToString("d2", cul) + ":" + ((int)((minutes) == "" ? 0 : double.Parse(minutes, cul))).ToString("d2", cul);
        }
        catch (System.Exception e) {
            ShowError(e, "__main_hours2hhmm");
            result = "";
        }
        return result;
    }
    /// <summary>
    /// On closing the location form, the control values are copied into var__main_loc in a fixed
    /// order: index 0 is the selected index of __main_cmbgmew, 1-3 the longitude
    /// degree/minute/second spinners, 4 the selected index of __main_cmbgmns, 5-7 the latitude
    /// spinners, 8 the __main_txtzt text and 9 __main_numsv. var__main_loc must be a string array
    /// of at least ten elements, otherwise the cast or an index throws and ShowError is called.
    /// </summary>
    string __main_frmlocation_close()
    {
        string result;
        try
        {
            ((string[])var__main_loc)[0] = __main_cmbgmew.SelectedIndex.ToString(cul);
            ((string[])var__main_loc)[1] = __main_numlondeg.Value.ToString(cul);
            ((string[])var__main_loc)[2] = __main_numlonmin.Value.ToString(cul);
            ((string[])var__main_loc)[3] = __main_numlonsec.Value.ToString(cul);
            ((string[])var__main_loc)[4] = __main_cmbgmns.SelectedIndex.ToString(cul);
            ((string[])var__main_loc)[5] = __main_numlatdeg.Value.ToString(cul);
            ((string[])var__main_loc)[6] = __main_numlatmin.Value.ToString(cul);
            ((string[])var__main_loc)[7] = __main_numlatsec.Value.ToString(cul);
            ((string[])var__main_loc)[8] = __main_txtzt.Text;
            ((string[])var__main_loc)[9] = __main_numsv.Value.ToString(cul);
            // Runs only after all ten slots are written, so the location is computed from the
            // values just read from the controls.
            __main_computelocation();
            result = "";
        }
        catch (System.Exception e) {
            ShowError(e, "__main_frmlocation_close");
            result = "";
        }
        return result;
    }
    /// <summary>
    /// Opens __main_frmexo; any exception from show is passed to ShowError.
    /// </summary>
    string __main_ni_click()
    {
        try
        {
            __main_frmexo.show();
            return "";
        }
        catch (System.Exception e) {
            ShowError(e, "__main_ni_click");
            return "";
        }
    }
    /// <summary>
    /// Builds "altitude/azimuth°/airmass" for a time given in days, for example "45.0/180.0°/1.4"
    /// when ho is 45° (1/cos 45° = 1.414, rounded to one decimal).
    /// </summary>
    string __main_addaltitude(string var__main_x)
    {
        string result = "";
        string airmass = "";
        try
        {
            // Days to .NET ticks: 86,400,000 ms per day times 10,000 ticks per ms, so 1 day is
            // 864,000,000,000 ticks. The value is passed on as an invariant-culture string.
            double ticks = ((var__main_x) == "" ? 0 : double.Parse(var__main_x, cul)) * 86400000 * 10000;
            __main_juliandate(ticks.ToString(cul));
            // Uses var__main_exo_ra and var__main_exo_de together with the date that
            // __main_juliandate just set; var__main_ho and var__main_az are read straight
            // afterwards.
            __main_azimuth(var__main_exo_ra, var__main_exo_de);
            // Airmass is sec(zenith distance). halfpi minus ho is taken as the zenith angle, so at
            // 30° altitude the result is 2.0.
            airmass = System.Math.Round(1 / System.Math.Cos(((var__main_halfpi) == "" ? 0 : double.Parse(var__main_halfpi, cul)) - ((var__main_ho) == "" ? 0 : double.Parse(var__main_ho, cul))), 1).ToString(cul);
            // Near or below the horizon the secant grows without limit or turns negative, so below
            // 0.08 (about 4.6° if ho is in radians) the airmass is shown as "-" instead.
            if (((var__main_ho) == "" ? 0 : double.Parse(var__main_ho, cul)) < 0.08)
            {
                airmass = "-";
            }
            // Altitude and azimuth are converted from radians to degrees with one decimal.
            result = ((((var__main_ho) == "" ? 0 : double.Parse(var__main_ho, cul)) * ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul))).ToString("n1", cul) + "/" + (((var__main_az) == "" ? 0 : double.Parse(var__main_az, cul)) * ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul))).ToString("n1", cul) + "°/" + airmass);
        }
        catch (System.Exception e) {
            ShowError(e, "__main_addaltitude");
            result = "";
        }
        return result;
    }
    /// <summary>
    /// Computes the Sun's longitude into var__main_l_sun, sets var__main_b_sun to "0" and computes
    /// var__main_r_sun, all from var__main_jd. Every sine argument is in degrees and is divided by
    /// var__main_rad before Math.Sin.
    /// </summary>
    string __main_sunposition()
    {
        string result = "";
        string years = "";
        try
        {
            // Julian years counted from JD 2451545 (J2000.0), with 365.25 days per year. Example:
            // jd = 2451545 gives about 0.000002.
            years = ((((var__main_jd) == "" ? 0 : double.Parse(var__main_jd, cul)) - 2451545 + 0.00074074) / 365.25).ToString(cul);
            // Linear mean longitude in degrees: 280.4603 at the epoch, advancing about 360° per
            // year, so it can pass 360 long before the normalisation below.
            var__main_l_sun = (280.4603 + 360.00769 * ((years) == "" ? 0 : double.Parse(years, cul))).ToString(cul);
            // Periodic corrections follow, each an amplitude in degrees times the sine of a linear
            // function of years; only this first amplitude also changes with years.
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + (1.9146 - 5E-05 * ((years) == "" ? 0 : double.Parse(years, cul))) * System.Math.Sin((359.991 * ((years) == "" ? 0 : double.Parse(years, cul)) + 357.538) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.02 * System.Math.Sin((719.981 * ((years) == "" ? 0 : double.Parse(years, cul)) + 355.05) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0048 * System.Math.Sin((19.341 * ((years) == "" ? 0 : double.Parse(years, cul)) + 234.95) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.002 * System.Math.Sin((329.64 * ((years) == "" ? 0 : double.Parse(years, cul)) + 247.1) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0018 * System.Math.Sin((4452.67 * ((years) == "" ? 0 : double.Parse(years, cul)) + 297.8) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0018 * System.Math.Sin((0.2 * ((years) == "" ? 0 : double.Parse(years, cul)) + 251.3) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0015 * System.Math.Sin((450.37 * ((years) == "" ? 0 : double.Parse(years, cul)) + 343.2) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0013 * System.Math.Sin((225.18 * ((years) == "" ? 0 : double.Parse(years, cul)) + 81.4) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0008 * System.Math.Sin((659.29 * ((years) == "" ? 0 : double.Parse(years, cul)) + 132.5) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0007 * System.Math.Sin((90.38 * ((years) == "" ? 0 : double.Parse(years, cul)) + 153.3) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0007 * System.Math.Sin((30.35 * ((years) == "" ? 0 : double.Parse(years, cul)) + 206.8) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0006 * System.Math.Sin((337.18 * ((years) == "" ? 0 : double.Parse(years, cul)) + 29.8) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0005 * System.Math.Sin((1.5 * ((years) == "" ? 0 : double.Parse(years, cul)) + 207.4) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0005 * System.Math.Sin((22.81 * ((years) == "" ? 0 : double.Parse(years, cul)) + 291.2) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0004 * System.Math.Sin((315.56 * ((years) == "" ? 0 : double.Parse(years, cul)) + 234.9) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0004 * System.Math.Sin((299.3 * ((years) == "" ? 0 : double.Parse(years, cul)) + 157.3) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0004 * System.Math.Sin((720.02 * ((years) == "" ? 0 : double.Parse(years, cul)) + 21.1) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0003 * System.Math.Sin((1079.97 * ((years) == "" ? 0 : double.Parse(years, cul)) + 352.5) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + 0.0003 * System.Math.Sin((44.43 * ((years) == "" ? 0 : double.Parse(years, cul)) + 329.7) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            // The summed degrees are passed through __main_ang and divided by var__main_rad to
            // give radians; a negative result gets pi2 added once.
            var__main_l_sun = ((double.Parse(__main_ang(var__main_l_sun), cul)) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul))).ToString(cul);
            if (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) < 0)
            {
                var__main_l_sun = (((var__main_l_sun) == "" ? 0 : double.Parse(var__main_l_sun, cul)) + ((var__main_pi2) == "" ? 0 : double.Parse(var__main_pi2, cul))).ToString(cul);
            }
            // The Sun's latitude is set to zero rather than computed.
            var__main_b_sun = "0";
            // The distance terms add up in the same way as the longitude terms; the first
            // amplitude changes slightly with years.
            var__main_r_sun = ((0.007256 - 2E-07 * ((years) == "" ? 0 : double.Parse(years, cul))) * System.Math.Sin((359.991 * ((years) == "" ? 0 : double.Parse(years, cul)) + 267.54) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_r_sun = (((var__main_r_sun) == "" ? 0 : double.Parse(var__main_r_sun, cul)) + 9.1E-05 * System.Math.Sin((719.98 * ((years) == "" ? 0 : double.Parse(years, cul)) + 265.1) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            // This argument does not depend on years, so the term is the constant 3E-05 * sin(90°)
            // = 3E-05 on every call.
            var__main_r_sun = (((var__main_r_sun) == "" ? 0 : double.Parse(var__main_r_sun, cul)) + 3E-05 * System.Math.Sin(90 / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_r_sun = (((var__main_r_sun) == "" ? 0 : double.Parse(var__main_r_sun, cul)) + 1.3E-05 * System.Math.Sin((4452.67 * ((years) == "" ? 0 : double.Parse(years, cul)) + 27.8) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_r_sun = (((var__main_r_sun) == "" ? 0 : double.Parse(var__main_r_sun, cul)) + 7E-06 * System.Math.Sin((450.4 * ((years) == "" ? 0 : double.Parse(years, cul)) + 254) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            var__main_r_sun = (((var__main_r_sun) == "" ? 0 : double.Parse(var__main_r_sun, cul)) + 7E-06 * System.Math.Sin((329.6 * ((years) == "" ? 0 : double.Parse(years, cul)) + 156) / ((var__main_rad) == "" ? 0 : double.Parse(var__main_rad, cul)))).ToString(cul);
            // The summed terms are the log10 of the Sun's distance in AU; 10 raised to them is the
            // distance that is stored.
            var__main_r_sun = ((10 * (new DDouble((var__main_r_sun) == "" ? 0 : double.Parse(var__main_r_sun, cul)))).ToString(cul));
            result = "";
        }
        catch (System.Exception e) {
            ShowError(e, "__main_sunposition");
            result = "";
        }
        return result;
    }
    /// <summary>
    /// Moves to the next record. The index grows by one and stops at var__main_exocount. There is
    /// no lower bound, and an empty index becomes 1.
    /// </summary>
    string __main_buttnext_click()
    {
        string result;
        try
        {
            var__main_e = (((var__main_e) == "" ? 0 : double.Parse(var__main_e, cul)) + 1).ToString(cul);
            // Clamp example: with exocount 25, clicking at e = 25 gives 26, which is set back to
            // 25, so the last record is loaded again.
            if (((var__main_e) == "" ? 0 : double.Parse(var__main_e, cul)) > ((var__main_exocount) == "" ? 0 : double.Parse(var__main_exocount, cul)))
            {
                var__main_e = var__main_exocount;
            }
            // The data are loaded before drawing so that __main_drawimage works on the record
            // selected by the new index.
            __main_getdata();
            __main_drawimage();
            // The menu caption is built after both calls, so it shows whatever var__main_p_n holds
            // at that point.
            __main_mnusavegskyplacemark.Text = "Save [" + var__main_p_n + "] for GSky";
            result = "";
        }
        catch (System.Exception e) {
            ShowError(e, "__main_buttnext_click");
            result = "";
        }
        return result;
    }
}
}
