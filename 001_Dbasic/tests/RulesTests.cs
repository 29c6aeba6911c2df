/*
 * Checks the program's astronomy routines and exoplanet figures by calling its methods by name on
 * a running main object and comparing the text results with values worked out here; the second
 * test first picks a catalogue row and clicks through the menu so the fields it reads are filled.
 */
using System;
using System.Linq;
using Dbasic;
using talleVex.talleVex;
using Xunit;
using static Harness;

public class RulesTests
{
	[Fact]
	public void DateAndAngleConversions()
	{
		Run(main =>
		{
			Assert.Equal("2000/01/01 12:00", Sub(main, "__main_jddatetime", "2451545", "1"));
			Assert.Equal("01/01", Sub(main, "__main_jddatetime", "2451545", "2"));
			// A Julian day starts at noon, so the added quarter day gives 18:00.
			Assert.Equal("18:00", Sub(main, "__main_jddatetime", "2451545.25", "3"));
			Assert.Equal("", Sub(main, "__main_jddatetime", "2451545", "4"));
			Assert.Equal("+10°29'59\"", Sub(main, "__main_degreede", "10.5"));
			Assert.Equal("-12°29'59\"", Sub(main, "__main_degreede", "-12.5"));
			Assert.Equal("06h00m00s", Sub(main, "__main_degreera", "90"));
			Assert.Equal("02h05m30s", Sub(main, "__main_min2time", "125.5"));
			// 2.999 hours is 179.94 minutes, and the result is 02:59, not 03:00, so minutes are
			// cut, not rounded.
			Assert.Equal("02:59", Sub(main, "__main_hours2hhmm", "2.999"));
			Assert.Equal("12.5", Sub(main, "__main_sexagesimal2decimal", "12:30:00", "1"));
			Assert.Equal("-12.5", Sub(main, "__main_sexagesimal2decimal", "-12:30:00", "2"));
			// The sign survives even when the degree part is zero.
			Assert.Equal("-0.5", Sub(main, "__main_sexagesimal2decimal", "-00:30:00", "2"));
			Assert.Equal("330", Sub(main, "__main_ang", "-30"));
			// -5 hours wraps into the 0 to 24 range as 19.
			Assert.Equal("19", Sub(main, "__main_hrs", "-5"));
			Assert.Equal(3 * Math.PI / 4, double.Parse(Sub(main, "__main_atnq", "1", "-1"), b4p.cul), 9);
			// Here the result is 7π/4 rather than -π/4, so the angle comes back in the 0 to 2π
			// range.
			Assert.Equal(7 * Math.PI / 4, double.Parse(Sub(main, "__main_atnq", "-1", "1"), b4p.cul), 9);
			// On the equator the parallactic angle of a star north of the zenith is near 180°.
			SetField(main, "var__main_sl", "0.1");
			SetField(main, "var__main_gb", "0");
			Assert.Equal(Math.Atan2(Math.Sin(0.1), -Math.Sin(0.5) * Math.Cos(0.1)), double.Parse(Sub(main, "__main_parallacticangle", "0", "0.5"), b4p.cul), 9);
		});
	}

	/// <summary>
	/// 51 Peg: Doppler velocity, equilibrium temperature, luminosity and habitable zone, each a
	/// product of powers; Gl 876 b: the Doppler velocity of a heavy planet round a light star.
	/// </summary>
	[Fact]
	public void StarAndPlanetFiguresAreProductsOfPowers()
	{
		Run(main =>
		{
			Field<Listview>(main, "__main_lv1").SelectRow(3);
			Click(main, "__main_mnuselect");
			Click(main, "__main_buttexodata");
			Func<double, double, double, double, double> doppler = (mj, msun, days, e) =>
			{
				double mp = mj * 1.8987919344e27, ms = msun * 1.9891e30;
				// Turns the masses to kilograms and the period from days to seconds, then builds
				// the velocity as a product of powers with the eccentricity factor.
				return Math.Pow(2 * Math.PI * 6.67259e-11 / (days * 86400), 1 / 3.0) * mp / Math.Pow(ms + mp, 2 / 3.0) / Math.Sqrt(1 - e * e);
			};
			double k = doppler(0.468, 1.11, 4.23077, 0.013);
			Assert.InRange(double.Parse(Field<string>(main, "var__main_p_v"), b4p.cul), k - 0.2, k + 0.2);

			// The expected temperature is cut down to a multiple of ten.
			double teff = Math.Floor(Math.Pow(10, (14.551 - 0.67) / 3.684) / 10) * 10, radius = 1.27 * 0.00464913;
			Assert.Equal(teff.ToString(b4p.cul), Field<string>(main, "var__main_s_tf"));
			Func<double, double> equilibrium = distance => teff * Math.Sqrt(radius / (2 * distance)) * Math.Pow(1 - 0.5, 0.25) - 273;
			string[] range = Field<Listview>(main, "__main_lv2").Cellget("Value", 2).Split(' ');
			// The two distances are the orbit scaled by 1 ± 0.013, the eccentricity given to
			// doppler above; the farther one gives the first, cooler end of the range.
			Assert.InRange(double.Parse(range[0], b4p.cul), equilibrium(0.052 * 1.013) - 1, equilibrium(0.052 * 1.013) + 1);
			Assert.InRange(double.Parse(range[2].Split('°')[0], b4p.cul), equilibrium(0.052 * 0.987) - 1, equilibrium(0.052 * 0.987) + 1);

			double luminosity = Math.Pow(10, 0.4 * (4.83 - (5.49 + 5 * (Math.Log10(3.2616 / 50) + 1))));
			Assert.Equal(luminosity, double.Parse(Field<string>(main, "var__main_s_l"), b4p.cul), 9);
			// The habitable zone edges are the star radius times the square of the temperature
			// over 373 and over 273.
			Assert.Equal(radius * Math.Pow(teff / 373, 2), double.Parse(Field<string>(main, "var__main_s_ri"), b4p.cul), 9);
			Assert.Equal(radius * Math.Pow(teff / 273, 2), double.Parse(Field<string>(main, "var__main_s_ro"), b4p.cul), 9);

			Field<Listview>(main, "__main_lv1").SelectRow(8);
			Click(main, "__main_mnuselect");
			// Only the row is selected again here, with no button click; the velocity check still
			// expects the field to be updated.
			k = doppler(1.935, 0.32, 60.94, 0.025);
			Assert.InRange(double.Parse(Field<string>(main, "var__main_p_v"), b4p.cul), k - 0.1, k + 0.1);
		});
	}
}
