/*
 * End-to-end tests of the planet catalogue program, each running one job through Harness.Run: the
 * program starts on its own thread, the job drives menus and controls through reflection, and the
 * checks read fields, pixels, files and message-box texts. The program keeps its variables in
 * fields named var__main_*, mostly as strings formatted with b4p.cul, so tests parse them with
 * that culture. The expected names and numbers come from the 14-row catalogue beside the assembly.
 * Some tests also need the gsky folder, a python3 script with its images, or the current user's
 * registry.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Linq;
using System.Windows.Forms;
using Dbasic;
using Dbasic.EnhancedControls;
using talleVex.talleVex;
using Xunit;
using static Harness;

public class ProgramTests
{
	[Fact]
	public void StartLoadsTheCatalogueAndShowsTheFirstPlanet()
	{
		Run(main =>
		{
			Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), form => form.Modal);
			// The catalogue has 14 rows, and every later count, such as the 14 placemarks and the
			// "Database of 14 planets" text, rests on this.
			Assert.Equal(14, Field<Listview>(main, "__main_lv1").RowCount);
			Assert.Equal(4, Field<CEnhancedCombo>(main, "__main_cmbtransit").Items.Count);
			Assert.Same(main.htControls["__main_frmexo"], main.mainForm);
			Assert.True(main.mainForm.Visible);
			Assert.Equal("14 Her b", Field<string>(main, "var__main_p_n"));
			Assert.Equal("Save [14 Her b] for GSky", Field<CEnhancedMenu>(main, "__main_mnusavegskyplacemark").Text);
			Assert.True(Field<CEnhancedForm>(main, "__main_frmlocation").Visible);
			// The registration reminder timer runs from the start.
			// RegistrationRefusesAWrongKeyAndRemindsEveryMinute checks that it keeps running after
			// a refused key.
			Assert.True(Field<CEnhancedTimer>(main, "__main_timerreg").Enabled);
			Assert.False(Field<CEnhancedMenu>(main, "__main_mnubacklight").Enabled);
			Assert.Equal(8.5f, Field<CEnhancedLabel>(main, "__main_lababout").Font.Size);
			// The planet's name is drawn in orange at 5, 23.
			Assert.Contains(Enumerable.Range(5, 100), x => Enumerable.Range(23, 15).Any(y => Pixel(main, "__main_frmexo", x, y).R > 200 && Pixel(main, "__main_frmexo", x, y).B < 100));
		});
	}

	[Fact]
	public void NextAndPreviousAreClampedAtBothEnds()
	{
		Run(main =>
		{
			// Fifteen clicks are two more than the 13 steps from index 0 to the last index of 14
			// rows, so the last two clicks test the upper clamp.
			for (int i = 0; i < 15; i++)
			{
				Click(main, "__main_buttnext");
			}
			Assert.Equal("13", Field<string>(main, "var__main_e"));
			Assert.Equal("Ups And b", Field<string>(main, "var__main_p_n"));
			Assert.Equal("Save [Ups And b] for GSky", Field<CEnhancedMenu>(main, "__main_mnusavegskyplacemark").Text);
			for (int i = 0; i < 15; i++)
			{
				Click(main, "__main_buttprev");
			}
			Assert.Equal("0", Field<string>(main, "var__main_e"));
			Assert.Equal("14 Her b", Field<string>(main, "var__main_p_n"));
		});
	}

	[Fact]
	public void ListSelectLoadsTheSelectedRow()
	{
		Run(main =>
		{
			Click(main, "__main_mnulistview");
			CEnhancedForm list = Field<CEnhancedForm>(main, "__main_frmexolist");
			Assert.True(list.Visible);
			// SelectRow takes a zero-based index, so 3 is the fourth row, "51 Peg b". Only the
			// menu Select click then loads it into the main window.
			Field<Listview>(main, "__main_lv1").SelectRow(3);
			Click(main, "__main_mnuselect");
			Assert.Equal("51 Peg b", Field<string>(main, "var__main_p_n"));
			Assert.False(list.Visible);
		});
	}

	[Fact]
	public void DetailsSwitchBetweenPlanetStarAndUnits()
	{
		Run(main =>
		{
			Listview details = Field<Listview>(main, "__main_lv2");
			Click(main, "__main_buttexodata");
			Assert.True(Field<CEnhancedForm>(main, "__main_frmdetails").Visible);
			Assert.Equal("4.64", details.Cellget("Value", 0));
			// The planet view is already showing, so its switch item is disabled. The units item
			// checked at the end follows the same rule.
			Assert.False(Field<CEnhancedMenu>(main, "__main_mnuswitchplanet").Enabled);
			Click(main, "__main_mnuswitchstar");
			Assert.Equal(" Star 14 Her  - 1 planet(s)", Field<CEnhancedImageButton>(main, "__main_labdetails").Text);
			// 14 Her's radius is "-" in the catalogue, so it is computed from magnitude, distance
			// and colour: L = 10^(0.4 (4.83 - M)), T = 10^((14.551 - B-V) / 3.684), R = sqrt(L) (5778 / T)^2.
			double absolute = 6.67 + 5 * (Math.Log10(3.2616 / 59) + 1);
			// Traced with 59 and 6.67: absolute magnitude is about 5.38, sqrt(L) is about 0.775
			// and T is about 5076 K, so R is about 0.775 × 1.296, roughly 1.0 solar radius.
			double radius = Math.Sqrt(Math.Pow(10, 0.4 * (4.83 - absolute))) * Math.Pow(5778 / Math.Pow(10, (14.551 - 0.90) / 3.684), 2);
			Assert.Equal(Math.Round(radius, 2) + " x Sun", details.Cellget("Value", 7));
			Click(main, "__main_mnuswitchunits");
			Assert.Equal(13, details.RowCount);
			// After the units switch the table has 13 rows, and row 1 gives one astronomical unit
			// in kilometres with group separators.
			Assert.Equal("149,597,870.691 km", details.Cellget("Value", 1));
			Assert.False(Field<CEnhancedMenu>(main, "__main_mnuswitchunits").Enabled);
		});
	}

	[Fact]
	public void MassDistributionDrawsAHistogram()
	{
		Run(main =>
		{
			Click(main, "__main_buttexograph");
			Assert.True(Field<CEnhancedForm>(main, "__main_frmexomass").Visible);
			Click(main, "__main_buttgmass");
			Assert.Equal(" Mass Distribution", Field<CEnhancedImageButton>(main, "__main_labgraph").Text);
			// Nine planets under one Jupiter mass, two under two, one each under three, four and five.
			Assert.Equal(new[] { null, "9", "2", "1", "1", "1", null }, ((string[])Field<object>(main, "var__main_dis")).Take(7));
			// Bin 1's bar rises 9 x 1.5 px from y 219, in red.
			Assert.Equal(System.Drawing.Color.Red.ToArgb(), Pixel(main, "__main_frmexomass", 20, 210).ToArgb());
			// The bar's top sits at 219 − 9 × 1.5 = 205.5. Row 210 lies inside the red bar, and
			// row 186 lies above it on the black background.
			Assert.Equal(System.Drawing.Color.Black.ToArgb(), Pixel(main, "__main_frmexomass", 20, 186).ToArgb());
			// 14 Her's radius is "-": it counts as 0, in bin 1.
			Click(main, "__main_buttgradii");
			// The radius bins hold 8 + 6 = 14 planets, all of the catalogue, because the "-"
			// radius is counted in bin 1 and not dropped.
			Assert.Equal(new[] { null, "8", "6", null }, ((string[])Field<object>(main, "var__main_dis")).Take(4));
		});
	}

	[Fact]
	public void ViewFromPlanetMovesTheViewpoint()
	{
		Run(main =>
		{
			Click(main, "__main_buttexoview");
			Assert.True(Field<CEnhancedForm>(main, "__main_frmview").Visible);
			Assert.Equal("2.77", Field<string>(main, "var__main_rv_s"));
			Click(main, "__main_buttexoperi");
			// Perihelion is the distance times (1 − e): 2.77 × 0.631 = 1.74787. Aphelion below is
			// 2.77 × 1.369 = 3.79213.
			Assert.Equal(2.77 * (1 - 0.369), double.Parse(Field<string>(main, "var__main_rv_s"), b4p.cul), 9);
			Click(main, "__main_buttexoaphe");
			Assert.Equal(2.77 * (1 + 0.369), double.Parse(Field<string>(main, "var__main_rv_s"), b4p.cul), 9);
			Field<CEnhancedNumUpDown>(main, "__main_numexofov").Value = 50;
			// Setting Value makes the program recompute the label. The width is the field of view
			// in radians times the aphelion distance: 50 / 57.2958 × 3.79213 ≈ 3.309, shown as
			// "3.309AU".
			Assert.Equal((50 * 2.77 * 1.369 / 57.2957795130824).ToString("n3", b4p.cul) + "AU", Field<CEnhancedLabel>(main, "__main_labauwide").Text);
			Assert.True(Field<CEnhancedImageButton>(main, "__main_buttexoperi").Enabled);
			// HD 209458 b's orbit is circular: no perihelion or aphelion.
			Field<Listview>(main, "__main_lv1").SelectRow(11);
			Click(main, "__main_mnuselect");
			Click(main, "__main_buttexoview");
			Assert.False(Field<CEnhancedImageButton>(main, "__main_buttexoperi").Enabled);
			Assert.False(Field<CEnhancedImageButton>(main, "__main_buttexoaphe").Enabled);
		});
	}

	private static DateTime FromJulian(double jd)
	{
		// Julian day 2451545 is 2000-01-01 12:00, so 2451546.5 gives 2000-01-03 00:00. The result
		// has no DateTimeKind, and the callers treat it as UT.
		return new DateTime(2000, 1, 1, 12, 0, 0).AddDays(jd - 2451545);
	}

	[Fact]
	public void TransitWindowShowsTheNextTransitsOfTheChosenPlanet()
	{
		Run(main =>
		{
			Click(main, "__main_mnutransits");
			CEnhancedForm transits = Field<CEnhancedForm>(main, "__main_frmexotransit");
			Assert.True(transits.Visible);
			Field<CEnhancedCombo>(main, "__main_cmbtransit").SelectedIndex = 2;
			Assert.Equal(" HD 209458 b Transits", Field<CEnhancedImageButton>(main, "__main_labtrname").Text);
			Assert.Equal("HD 209458 b", Field<string>(main, "var__main_p_n"));
			Assert.Equal(15, Field<CEnhancedListBox>(main, "__main_lstb").Items.Count);
			string[] next = Field<CEnhancedLabel>(main, "__main_labe").Text.Split(new[] { "\r\n" }, StringSplitOptions.None);
			Assert.EndsWith(" Heliocentric UT", next[0]);
			Assert.EndsWith(" Geocentric UT", next[1]);
			Assert.EndsWith(" Local Time", next[2]);
			// The current UT as a Julian day, counted from the same epoch that FromJulian uses.
			double now = (DateTime.UtcNow - new DateTime(2000, 1, 1, 12, 0, 0)).TotalDays + 2451545;
			double t0 = 2452826.628521, period = 3.52474859;
			// The next transit after now is t0 plus floor((now − t0) / period) + 1 periods. If now
			// is 10.3 periods past t0, floor gives 10, and the expected time is 11 periods after
			// t0.
			DateTime expected = FromJulian(t0 + (Math.Floor((now - t0) / period) + 1) * period);
			DateTime shown = DateTime.ParseExact(next[0].Substring(0, 16), "yyyy/MM/dd HH:mm", b4p.cul);
			// The first 16 characters keep only whole minutes, so the shown time can trail the
			// exact transit by less than a minute but never lead it.
			Assert.InRange((expected - shown).TotalMinutes, 0, 1);

			Click(main, "__main_butttransitview");
			Assert.True(Field<CEnhancedForm>(main, "__main_frmtransitview").Visible);
			Assert.Equal(" Transit View of HD 209458 b", Field<CEnhancedImageButton>(main, "__main_labview").Text);
			// The bitmap is read after each click through the reference taken here. The pixel
			// checks therefore hold only while the form keeps drawing onto this same object.
			object fore = typeof(CEnhancedForm).GetField("foreSurface", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(main.htControls["__main_frmtransitview"]);
			Click(main, "__main_butttraddsun");
			Assert.Equal(-8093052, ((System.Drawing.Bitmap)fore).GetPixel(169, 129).ToArgb());
			Click(main, "__main_butttraddsun");
			// The second click takes the added sun away again, and the pixel goes back to the
			// program's transparent colour.
			Assert.Equal(main.transColor.ToArgb(), ((System.Drawing.Bitmap)fore).GetPixel(169, 129).ToArgb());

			Control data = Field<CEnhancedPanel>(main, "__main_pantrdata");
			Click(main, "__main_buttswapimage");
			Assert.False(data.Visible);
			Click(main, "__main_buttswapimage");
			Assert.True(data.Visible);

			transits.Close();
			Assert.False(transits.Visible);
			Assert.Equal("14 Her b", Field<string>(main, "var__main_p_n"));
		});
	}

	/// <summary>
	/// Each transit of the list carries the star's altitude and azimuth at the transit's local
	/// time, here at 10° E, 50° N in zone +1, reckoned from the mean sidereal time.
	/// </summary>
	[Fact]
	public void TransitListGivesAltitudeAndAzimuthAtTheTransitTime()
	{
		Run(main =>
		{
			Click(main, "__main_mnutransits");
			Field<CEnhancedCombo>(main, "__main_cmbtransit").SelectedIndex = 2;
			foreach (string line in Field<CEnhancedListBox>(main, "__main_lstb").Items)
			{
				DateTime local = DateTime.ParseExact(line.Substring(0, 16), "yyyy/MM/dd HH:mm", b4p.cul);
				string[] shown = line.Substring(line.IndexOf("LT") + 2).Trim().Split('/');
				// Subtracting the zone hour from the listed local time gives UT, which is then
				// turned into a Julian day.
				double jd = (local.AddHours(-1) - new DateTime(2000, 1, 1, 12, 0, 0)).TotalDays + 2451545;
				double rad = Math.PI / 180, lat = 50 * rad, ra = 5.773460, dec = 0.329593;
				// Hour angle is the mean sidereal time plus the 10° east longitude, minus the
				// right ascension in radians (ra). dec is the declination in radians.
				double hourAngle = (280.46061837 + 360.98564736629 * (jd - 2451545) + 10) * rad - ra;
				double altitude = Math.Asin(Math.Sin(lat) * Math.Sin(dec) + Math.Cos(lat) * Math.Cos(dec) * Math.Cos(hourAngle)) / rad;
				double azimuth = Math.Atan2(-Math.Cos(dec) * Math.Sin(hourAngle), Math.Sin(dec) * Math.Cos(lat) - Math.Cos(dec) * Math.Cos(hourAngle) * Math.Sin(lat)) / rad;
				// The list gives whole minutes; a minute moves the star by at most a quarter degree.
				Assert.InRange(double.Parse(shown[0], b4p.cul) - altitude, -0.35, 0.35);
				// Adding 540, taking the result modulo 360 and subtracting 180 folds the
				// difference into −180 to 180. For example, a difference of 359.8° becomes −0.2°,
				// which passes.
				Assert.InRange(Math.Abs((double.Parse(shown[1].TrimEnd('°'), b4p.cul) - azimuth + 540) % 360 - 180), 0, 0.6);
			}
		}, "0,10,0,0,0,50,0,0,1,0,");
	}

	[Fact]
	public void LocationIsStoredAndRecomputedOnClose()
	{
		Run(main =>
		{
			Click(main, "__main_mnulocation");
			CEnhancedForm location = Field<CEnhancedForm>(main, "__main_frmlocation");
			Assert.True(location.Visible);
			// Index 1 of both hemisphere combos gives a negative angle. The expected values below
			// are −10° and −50.5° (50° 30′) in radians.
			Field<CEnhancedNumUpDown>(main, "__main_numlondeg").Value = 10;
			Field<CEnhancedCombo>(main, "__main_cmbgmew").SelectedIndex = 1;
			Field<CEnhancedNumUpDown>(main, "__main_numlatdeg").Value = 50;
			Field<CEnhancedNumUpDown>(main, "__main_numlatmin").Value = 30;
			Field<CEnhancedCombo>(main, "__main_cmbgmns").SelectedIndex = 1;
			Field<CEnhancedTextBox>(main, "__main_txtzt").Text = "2";
			Field<CEnhancedNumUpDown>(main, "__main_numsv").Value = 1;
			// Closing the location form is what stores the inputs and recomputes the angles.
			// Nothing is checked before it.
			location.Close();
			Assert.False(location.Visible);
			Assert.Equal("1", Field<string[]>(main, "var__main_loc")[0]);
			Assert.Equal(-10 / 57.2957795130824, double.Parse(Field<string>(main, "var__main_gl"), b4p.cul), 12);
			Assert.Equal(-50.5 / 57.2957795130824, double.Parse(Field<string>(main, "var__main_gb"), b4p.cul), 12);
			// Zone text 2 plus numsv 1 gives 3 hours, which is 0.125 of a day.
			Assert.Equal(3 / 24d, double.Parse(Field<string>(main, "var__main_deltat"), b4p.cul), 12);
		});
	}

	[Fact]
	public void GSkyExportWritesKmlFiles()
	{
		Run(main =>
		{
			Assert.Equal(new[] { "KML file for Google Sky saved for 14 Her b" }, Answering(DialogResult.OK, () => Click(main, "__main_mnusavegskyplacemark")));
			string kml = File.ReadAllText(Path.Combine(Dir, "gsky", "14 Her b.kml"));
			Assert.Contains("<name>14 Her b</name>", kml);
			Assert.Contains("UNREGISTERED", kml);
			Assert.Contains("</Document>\r\n</kml>", kml);
			Assert.Equal(new[] { "KML file for Google Sky saved for all planets" }, Answering(DialogResult.OK, () => Click(main, "__main_mnusavegskyoverlay")));
			kml = File.ReadAllText(Path.Combine(Dir, "gsky", "allplanets.kml"));
			// Splitting on the tag gives one more piece than there are tags, so 14 means one
			// placemark per catalogue row.
			Assert.Equal(14, kml.Split(new[] { "<Placemark>" }, StringSplitOptions.None).Length - 1);
			Assert.Contains("<name>Ups And b</name>", kml);
			// The overlay export steps through every row but leaves the current index at 0. It
			// also hides the progress bar and re-enables the main window.
			Assert.Equal("0", Field<string>(main, "var__main_e"));
			Assert.False(Field<CEnhancedLabel>(main, "__main_prgbar").Visible);
			Assert.True(main.mainForm.Enabled);

			// A failed export gives the window back and closes its file, so the next one is saved.
			Listview list = Field<Listview>(main, "__main_lv1");
			string ra = list.Cellget("RA", 2);
			// An empty RA in row 2 makes the overlay export fail partway. The error box is
			// answered Yes, so the program carries on.
			list.Cellset("RA", 2, "");
			// Only the first line of each box text is compared, because the error box adds further
			// lines after a carriage return.
			Assert.Contains("An error occurred on sub __main_generategsky.", Answering(DialogResult.Yes, () => Click(main, "__main_mnusavegskyoverlay")).Select(t => t.Split('\r')[0]));
			Assert.False(Field<CEnhancedLabel>(main, "__main_prgbar").Visible);
			Assert.True(main.mainForm.Enabled);
			list.Cellset("RA", 2, ra);
			// A single success message shows that the earlier failure left nothing open that would
			// block the next save.
			Assert.StartsWith("KML file for Google Sky saved for ", Assert.Single(Answering(DialogResult.OK, () => Click(main, "__main_mnusavegskyplacemark"))));
		});
	}

	[Fact]
	public void PlanetCountDownloadsAndSavesItOrShowsTheSavedCountOffline()
	{
		// Binding to port 0 lets the system choose a free port. The listener is then stopped so
		// the python3 server can bind that port.
		TcpListener free = new TcpListener(IPAddress.Loopback, 0);
		free.Start();
		int port = ((IPEndPoint)free.LocalEndpoint).Port;
		free.Stop();
		Process server = Process.Start(new ProcessStartInfo("python3", string.Join(" ", Path.Combine(Dir, "planetstats.py"), Path.Combine(Dir, "exodata", "keigai.csv"), Path.Combine(Dir, "images"), port)) { UseShellExecute = false });
		// The program's web requests go through this proxy, so the local server answers them
		// whatever host they name.
		WebProxy proxy = new WebProxy("http://127.0.0.1:" + port);
		try
		{
			Run(main =>
			{
				WebRequest.DefaultWebProxy = proxy;
				// Waits up to the default 5 s until the server accepts a connection, because the
				// process starts serving some time after Process.Start.
				Pump(() => { try { new TcpClient("127.0.0.1", port).Close(); return true; } catch (SocketException) { return false; } });
				// The 10,000 zero bytes stand in for a stale image. The next check shows that the
				// download overwrites it with the served upsand.jpg.
				File.WriteAllBytes(Path.Combine(Dir, "lpcur.jpg"), new byte[10000]);
				Assert.Empty(Answering(DialogResult.OK, () => Click(main, "__main_mnupcount")));
				Assert.True(Field<CEnhancedForm>(main, "__main_frmpcount").Visible);
				Assert.Equal("14,10,4,0,Ups And b,44,0.69 x Jupiter,4.617", File.ReadAllText(Path.Combine(Dir, "lpcur.ini")).TrimEnd());
				Assert.Equal(File.ReadAllBytes(Path.Combine(Dir, "images", "upsand.jpg")), File.ReadAllBytes(Path.Combine(Dir, "lpcur.jpg")));
				Assert.NotNull(Field<CEnhancedImage>(main, "__main_imgpc").MyBitmap);

				server.Kill();
				server.WaitForExit();
				// Clearing the count makes the next check prove that the offline path reloads it
				// from the lpcur.ini saved by the download.
				Field<string[]>(main, "var__main_pc")[0] = "";
				Assert.Equal(new[] { "Device is offline. Last saved data is shown if available." }, Answering(DialogResult.OK, () => Click(main, "__main_mnupcount")));
				Assert.Equal("14", Field<string[]>(main, "var__main_pc")[0]);
			});
		}
		finally
		{
			// DefaultWebProxy is process-wide, so it is reset here to keep later requests off the
			// stopped server.
			WebRequest.DefaultWebProxy = null;
			if (!server.HasExited)
			{
				server.Kill();
			}
		}
	}

	[Fact]
	public void AboutShowsThePlanetCount()
	{
		Run(main =>
		{
			Click(main, "__main_mnuabout");
			Assert.True(Field<CEnhancedForm>(main, "__main_frmabout").Visible);
			Assert.StartsWith("Keigai for the Desktop\r\nDatabase of 14 planets\r\n", Field<CEnhancedLabel>(main, "__main_lababout").Text);
		});
	}

	[Fact]
	public void RegistrationRefusesAWrongKeyAndRemindsEveryMinute()
	{
		Run(main =>
		{
			CEnhancedTimer reminder = Field<CEnhancedTimer>(main, "__main_timerreg");
			// A null input makes Answering press Cancel, so the second attempt shows no message
			// and the menu stays enabled.
			Assert.Equal(new[] { "Wrong registration key!" }, Answering(DialogResult.OK, () => Click(main, "__main_mnuregister"), "WRONG"));
			Assert.True(reminder.Enabled);
			Assert.Empty(Answering(DialogResult.OK, () => Click(main, "__main_mnuregister")));
			Assert.True(reminder.Enabled);
			Assert.True(Field<CEnhancedMenu>(main, "__main_mnuregister").Enabled);
			Assert.Equal(60000, reminder.Interval);
			// With the interval cut to 100 ms, 400 ms of pumping lets several reminders fire. Each
			// one is a message box that Answering closes.
			List<string> texts = Answering(DialogResult.OK, () => { reminder.Interval = 100; Pump(() => false, 400); reminder.Enabled = false; });
			Assert.NotEmpty(texts);
			Assert.All(texts, text => Assert.StartsWith("Please register Keigai.", text));
		});
	}

	[Fact]
	public void ExitAsksFirstThenSavesTheLocationForTheNextStart()
	{
		const string keyName = "Software\\ZalroVia\\Keigai";
		// CreateSubKey makes sure the key exists. The old Path value is kept so the finally block
		// can put it back, or delete it if there was none.
		object path = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName).GetValue("Path");
		string ini = null;
		try
		{
			Run(main =>
			{
				Field<CEnhancedNumUpDown>(main, "__main_numlondeg").Value = 20;
				Field<CEnhancedForm>(main, "__main_frmlocation").Close();
				// Answering No leaves the program running. Only the Yes answer below sets
				// quitFlag, and it writes the program's path to the registry and the location to
				// keigai.ini.
				Assert.Equal(new[] { "Sure to close Keigai?" }, Answering(DialogResult.No, () => Click(main, "__main_mnuexit")));
				Assert.True(main.mainForm.Visible);
				Assert.Equal(new[] { "Sure to close Keigai?" }, Answering(DialogResult.Yes, () => Click(main, "__main_mnuexit")));
				Assert.True(main.quitFlag);
				Assert.Equal(main.b4pdir + "\\keigai.exe", Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName).GetValue("Path"));
				ini = File.ReadAllText(Path.Combine(Dir, "keigai.ini"));
			});
			// The saved file begins with a "0," line and then the longitude of 20 on its own line.
			Assert.StartsWith("0," + Environment.NewLine + "20," + Environment.NewLine, ini);
			// The second start is given the saved file. It restores the longitude and does not
			// open the location form, which the first test sees open on a start without one.
			Run(main =>
			{
				Assert.Equal(20, Field<CEnhancedNumUpDown>(main, "__main_numlondeg").Value);
				Assert.False(Field<CEnhancedForm>(main, "__main_frmlocation").Visible);
			}, ini);
		}
		finally
		{
			using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName))
			{
				if (path == null)
				{
					key.DeleteValue("Path", false);
				}
				else
				{
					key.SetValue("Path", path);
				}
			}
		}
	}

	[Fact]
	public void PocketDeviceTrayIconShowsTheMainWindow()
	{
		Run(main =>
		{
			// With cPPC set to the string "true", running the start sub again sets up the
			// pocket-device behaviour, the tray icon among it.
			SetField(main, "cPPC", "true");
			Assert.Empty(Answering(DialogResult.OK, () => Sub(main, "__main_app_start")));
			main.mainForm.Hide();
			object tray = typeof(NotifyIconNS.NotifyIcon).GetField("icon", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(main.htControls["__main_ni"]);
			// Invokes the inner tray icon's protected OnClick, as a user's click would, after the
			// main window has been hidden.
			typeof(NotifyIcon).GetMethod("OnClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(tray, new object[] { EventArgs.Empty });
			Assert.True(main.mainForm.Visible);
			Assert.Empty(Answering(DialogResult.OK, () =>
			{
				Sub(main, "__main_mnubacklight_click");
				Assert.True(Field<CEnhancedMenu>(main, "__main_mnubacklight").Checked);
				Sub(main, "__main_mnubacklight_click");
				Assert.False(Field<CEnhancedMenu>(main, "__main_mnubacklight").Checked);
				Sub(main, "__main_mnuminimize_click");
			}));
		});
	}

	[Fact]
	public void ErrorBoxContinuesOnYesAndQuitsOnNo()
	{
		Run(main =>
		{
			// The text "x" cannot be converted, so the sub ends in the error box. Yes lets the
			// program go on with quitFlag still false.
			List<string> texts = Answering(DialogResult.Yes, () => Sub(main, "__main_sexagesimal2decimal", "x", "1"));
			Assert.StartsWith("An error occurred on sub __main_sexagesimal2decimal.", Assert.Single(texts));
			Assert.False(main.quitFlag);
			Assert.True(Field<CEnhancedTimer>(main, "__main_timerreg").Enabled);
			// Answering No quits: quitFlag is set and the main window is closed, so Run's timer
			// does not close it a second time.
			Answering(DialogResult.No, () => Sub(main, "__main_sexagesimal2decimal", "x", "1"));
			Assert.True(main.quitFlag);
			Assert.False(main.mainForm.Visible);
		});
	}
}
