/*
 * Tests for the shared helpers behind the values tables: unit conversions, percent of a limit
 * curve, value, GPS and frequency formatting, the RM2 history, spectrum and peak-history tables,
 * and the dataset view's date and time labels. Each RM2 table test builds a small dataset with
 * Rm2History, which resets the header's temp display values and zooms to 100% before the
 * CValuesHelpers methods turn the sub-datasets into caption, value and status arrays. The
 * constructor fixes invariant number and date formats, so every expected string is independent of
 * the machine's culture.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Standard.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// The rules the values tables rest on: unit conversions, percent of a standard, value formatting, RM2 history tables.
	/// </summary>
	public class AppCoreTests
	{
		/// <summary>
		/// xUnit creates a new instance for each test, so the formats and the default dictionary
		/// are set up again before every test.
		/// </summary>
		public AppCoreTests()
		{
			CSharedObjects.NumberFormatInfo = NumberFormatInfo.InvariantInfo;
			CSharedObjects.DateTimeFormatInfo = DateTimeFormatInfo.InvariantInfo;
			CDictionary.CreateDefaultDictionary();
		}

		#region CSharedObjects

		/// <summary>
		/// Each row's conversion can be traced by hand. H to E multiplies by 120π, so 0.1 gives
		/// 37.699. Power density goes through E = sqrt(S·120π), so 10 W/m² gives sqrt(3769.9) ≈
		/// 61.400. B = E/c turns 300 V/m into 1 µT. Most rows have their inverse beside them.
		/// </summary>
		[Theory]
		[InlineData(0.1, teNBM.Nbm_A2_m2, teNBM.Nbm_V2_m2, 37.699)]	// H to E through Z0 = 120 pi
		[InlineData(1.0, teNBM.Nbm_W_m2, teNBM.Nbm_V2_m2, 61.400)]	// 1 mW/cm² = 10 W/m²
		[InlineData(1.0, teNBM.Nbm_H, teNBM.Nbm_V2_m2, 19.416)]	// 1 W/m²
		[InlineData(37.699, teNBM.Nbm_V2_m2, teNBM.Nbm_A2_m2, 0.1)]
		[InlineData(61.400, teNBM.Nbm_V2_m2, teNBM.Nbm_W_m2, 1.0)]
		[InlineData(300.0, teNBM.Nbm_V2_m2, teNBM.Nbm_uT, 1.0)]
		[InlineData(-5.0, teNBM.Nbm_V2_m2, teNBM.Nbm_H, 0.0)]		// negative input gives 0
		public void UnitConversion_ConvertsThroughTheSquaredField(double Value, teNBM Source, teNBM Target, double Expected)
		{
			// The last argument makes xUnit round both values to three decimals before comparing.
			Assert.Equal(Expected, CSharedObjects.UnitConversion(Value, Source, Target), 3);
		}

		/// <summary>
		/// Worked rows: 0.5 kV/m is 500 V/m. 1 A/m times µ0 is about 1.2566 µT. 1 mT is 10 G, so 2
		/// mT is 20 G. Unlike UnitConversion, a negative input is returned unchanged rather than
		/// clamped to 0, and a unitless value passes through.
		/// </summary>
		[Theory]
		[InlineData(0.5, teNBM.Nbm_kV_m, teNBM.Nbm_V_m, 500.0)]
		[InlineData(1.0, teNBM.Nbm_A_m, teNBM.Nbm_uT, 1.2566)]
		[InlineData(1.2566371, teNBM.Nbm_uT, teNBM.Nbm_A_m, 1.0)]
		[InlineData(2.0, teNBM.Nbm_mT, teNBM.Nbm_G, 20.0)]
		[InlineData(-1.0, teNBM.Nbm_V_m, teNBM.Nbm_kV_m, -1.0)]		// a missing sample stays -1
		[InlineData(7.0, teNBM.Nbm_Unitless, teNBM.Nbm_V_m, 7.0)]
		public void UnitConversionEHP_ConvertsThroughGaussOrSquaredField(double Value, teNBM Source, teNBM Target, double Expected)
		{
			Assert.Equal(Expected, CSharedObjects.UnitConversionEHP(Value, Source, Target), 4);
		}

		/// <summary>
		/// A limit curve starting at 10 MHz. It is flat at 28 V/m up to 400 MHz, then
		/// 0.001375·f^Steepness up to 2 GHz (about 61.5 V/m there), then flat at 61 V/m up to 300
		/// GHz.
		/// </summary>
		static CStandard Standard()
		{
			CStandard std = new CStandard { EStartFrequency = 10e6 };
			std.AddEFieldSegment(new CStandardSegment { Frequency = 400e6, Value = 28, Steepness = 0 });
			std.AddEFieldSegment(new CStandardSegment { Frequency = 2e9, Value = 0.001375f, Steepness = 0.5f });
			std.AddEFieldSegment(new CStandardSegment { Frequency = 300e9, Value = 61, Steepness = 0 });
			return std;
		}

		/// <summary>
		/// The percent is the squared ratio to the limit. 14 against 28 gives (0.5)² = 25%. 41.25
		/// at 900 MHz meets 0.001375·sqrt(9e8) exactly, giving 100%. 30.5 against the last
		/// segment's 61 gives 25%.
		/// </summary>
		[Theory]
		[InlineData(100e6, 14.0, 25.0)]		// first segment: 28 V/m
		[InlineData(900e6, 41.25, 100.0)]		// 0.001375 * sqrt(f) = 41.25 V/m
		[InlineData(1e6, 28.0, 100.0)]		// below the start: first segment's value
		[InlineData(400e9, 30.5, 25.0)]		// above the last: last segment's value
		public void GetPercentOfStnd_ComparesSquaredFieldWithTheLimitCurve(double Frequency, double Value, double Expected)
		{
			Assert.Equal(Expected, CSharedObjects.GetPercentOfStnd(Value, Standard(), Frequency, teNBM.Nbm_V2_m2, teNBM.E), 2);
		}

		[Fact]
		public void GetPercentOfStndString_FormatsEAndHAndRefusesOtherFields()
		{
			// The string keeps four digits: 25 is written "25.00" and 100 is written "100.0".
			Assert.Equal("25.00 % STD", CSharedObjects.GetPercentOfStndString(14, Standard(), 100e6, teNBM.Nbm_V2_m2, teNBM.E));
			// This overload takes a plain number where the other takes a CStandard.
			Assert.Equal("100.0 % STD", CSharedObjects.GetPercentOfStndString(0.1, 37.699, 0.1 * 120 * Math.PI, teNBM.Nbm_A2_m2, teNBM.H));
			// Only E and H are compared with a limit. Another field gives "-" as a string and 0 as
			// a number.
			Assert.Equal("-", CSharedObjects.GetPercentOfStndString(14, Standard(), 100e6, teNBM.Nbm_V2_m2, teNBM.S));
			Assert.Equal(0.0, CSharedObjects.GetPercentOfStnd(14, 28, 1, teNBM.Nbm_V2_m2, teNBM.S));
		}

		/// <summary>
		/// A prefix is chosen so the shown number has four significant digits. For example, 1500
		/// V/m becomes 1.500 kV/m and 0.0125 becomes 12.50 mV/m. The fixed view caps at "&gt;9999",
		/// and µT is shown with four decimals and no prefix. For -1, V/m shows "--" while the power
		/// unit shows zero.
		/// </summary>
		[Theory]
		[InlineData(1500.0, teNBM.Nbm_V2_m2, teNBM.OK, "1.500 kV/m")]
		[InlineData(0.0125, teNBM.Nbm_V2_m2, teNBM.OK, "12.50 mV/m")]
		[InlineData(2e-6, teNBM.Nbm_A2_m2, teNBM.OK, "2.000 µA/m")]
		[InlineData(1500.0, teNBM.Nbm_W_m2, teNBM.OK, "1.500 W/cm²")]	// mW/cm² shown in W/cm²
		[InlineData(12345.0, teNBM.Nbm_V2_m2, teNBM.Nbm_FixedView, ">9999 V/m")]
		[InlineData(1.5, teNBM.Nbm_uT, teNBM.OK, "1.5000 µT")]
		[InlineData(-1.0, teNBM.Nbm_V_m, teNBM.OK, "--")]
		[InlineData(-1.0, teNBM.Nbm_H, teNBM.OK, "0.000 nW/m²")]		// garbage below 0 shows 0
		public void TriadValueNormalToString_PicksPrefixOrFixedDigits(double Value, teNBM Unit, teNBM Format, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.TriadValueNormalToString(Value, Unit, Format));
		}

		[Fact]
		public void TriadValueGraphToString_FixedViewRoundsWithoutPrefix()
		{
			// The graph's fixed view uses no prefix: 1500 keeps no decimals, while 0.0125 stays in
			// V/m.
			Assert.Equal("1500 V/m", CSharedObjects.TriadValueGraphToString(1500, teNBM.Nbm_V2_m2, teNBM.Nbm_FixedView));
			Assert.Equal("0.0125 V/m", CSharedObjects.TriadValueGraphToString(0.0125, teNBM.Nbm_V2_m2, teNBM.Nbm_FixedView));
			Assert.Equal("12.50", CSharedObjects.PercentValueExportToString(12.5));
		}

		/// <summary>
		/// DMS drops the sign and writes a hemisphere letter. For 48.1234, 0.1234·60 = 7.404,
		/// giving 7 minutes, and 0.404·60 = 24.24, giving 24.2 seconds. MINDEC keeps the sign on
		/// the degrees, so -0.5 must still read "-0". Zero in DMS gives just "0.0".
		/// </summary>
		[Theory]
		[InlineData(48.1234, "DMS", true, "48°7'24.2'' N")]
		[InlineData(-48.1234, "DMS", false, "48°7'24.2'' W")]
		[InlineData(-12.5, "MINDEC", true, "-12°30.000")]
		[InlineData(12.25, "MINDEC", false, "12°15.000")]
		[InlineData(-0.5, "MINDEC", true, "-0°30.000")]		// below one degree the sign stays
		[InlineData(12.25, "DEGDEC", true, "12.25000")]
		[InlineData(0.0, "DMS", true, "0.0")]
		public void GPSValueToString_WritesTheChosenFormat(double Value, string Format, bool Latitude, string Expected)
		{
			Assert.Equal(Expected, Latitude ? CSharedObjects.LatitudeValueToString(Value, Format) : CSharedObjects.LongitudeValueToString(Value, Format));
		}

		[Fact]
		public void AltitudeAndFrequency_AreScaledToTheirUnits()
		{
			// 100 m is 328.08 ft and 109.36 yd, both shown without decimals. A negative frequency
			// is written as "0 Hz".
			Assert.Equal("328 ft", CSharedObjects.GPSAltitudeToString(100, "Feet"));
			Assert.Equal("109 yd", CSharedObjects.GPSAltitudeToString(100, "Yard"));
			Assert.Equal("2.4 GHz", CSharedObjects.FreqToVariableTriadString(2.4e9));
			Assert.Equal("1.5 kHz", CSharedObjects.FreqToVariableTriadString(1500f));
			Assert.Equal("0 Hz", CSharedObjects.FreqToVariableTriadString(-1.0));
		}

		#endregion

		#region CValuesHelpers: RM2 history

		/// <summary>
		/// One history record at 14:00 plus the given seconds. Only the E overload and the E and H
		/// maxima vary between records; the averages and minima are fixed.
		/// </summary>
		static CSubDatasetHST_RM2 Sub(int Seconds, teNBM OverloadE, float EMax, float HMax)
		{
			return new CSubDatasetHST_RM2 { TimeStamp = new DateTime(2021, 3, 5, 14, 0, Seconds), OverloadE = OverloadE, OverloadH = teNBM.OVL_Not_Loaded,
				RssE_Max = EMax, RssE_Avg = 1.5f, RssE_Min = 0.25f, RssH_Max = HMax, RssH_Avg = 0.5f, RssH_Min = 0.05f };
		}

		/// <summary>
		/// Three history slots of 1 s (time scale 2), values in V/m, probe range up to 20 V/m, zoomed to 100%.
		/// </summary>
		static CDataset Rm2History()
		{
			// By the same rule as the caption test below, where a time scale of 60 gives a 30 s
			// interval, a scale of 2 gives 1 s. The three rows plus a current segment of 1 s make
			// a 3 s period. ProbeEmaxA = 20 is the range that the E maximum of 25 and the H
			// maximum of 21 exceed.
			CDatasetHeaderHST_RM2 dsh = new CDatasetHeaderHST_RM2 { HistoryTimeScale = 2, SampleRate = 1, TimeProgressCurrentSegment = 1,
				Unit = teNBM.Nbm_V2_m2, FirstDisplayUnit = teNBM.Nbm_V2_m2, ProbeEmaxA = 20, DeviceProductName = "RADMAN2" };
			CDataset ds = new CDataset(dsh, new List<CSubDataset> { Sub(0, teNBM.OVL_Not_Loaded, 2, 1), Sub(1, teNBM.OVL_E_Over_Loaded, 25, 1), Sub(2, teNBM.OVL_Not_Loaded, 3, 21) });
			// The temp display values are reset before the 100% zoom is assigned. The zoom sets
			// the TempXMin bound that the value tables filter rows by.
			CValuesChartHelpers.ResetTempValues(dsh);
			CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
			return ds;
		}

		[Fact]
		public void GetTableCaptionHST_ShowsPeriodAndInterval()
		{
			CDatasetHeaderHST_RM2 dsh = new CDatasetHeaderHST_RM2 { HistoryTimeScale = 60, SampleRate = 1, TimeProgressCurrentSegment = 15 };
			// Period = (rows − 1) × interval + current segment: (121 − 1) × 30 s + 15 s = 3615 s,
			// which is 1 h 0' 15''.
			Assert.Equal("History: Period 1h 0' 15'', Interval 30s", CValuesHelpers.GetTableCaptionHST(dsh, 121));
		}

		[Fact]
		public void GetColumnCaptionStringsHST_HasEAndHBlocksAndGPSColumns()
		{
			CDatasetHeaderHST_RM2 dsh = (CDatasetHeaderHST_RM2)Rm2History().DatasetHeader;
			// Two leading columns, then four per field: the overload flag, max, avg and min.
			Assert.Equal(new[] { "Index", "Date/Time", "ovlE", "MaxE", "AvgE", "MinE", "ovlH", "MaxH", "AvgH", "MinH" }, CValuesHelpers.GetColumnCaptionStringsHST(dsh, false));
			string[] withGPS = CValuesHelpers.GetColumnCaptionStringsHST(dsh, true);
			// GPS adds three columns after the ten, with Latitude first and Altitude last.
			Assert.Equal(new object[] { 13, "Latitude", "Altitude" }, new object[] { withGPS.Length, withGPS[10], withGPS[12] });
			dsh.TempGraphResultsDisplay = teNBM.Logging_RMS_Values;	// post-average view: as wide as its value rows
			Assert.Equal(new[] { "Index", "Date/Time", "OVL (E,H)" }, CValuesHelpers.GetColumnCaptionStringsHST(dsh, false).Take(3));
			// In the RMS view, E and H overloads share one column, giving 4 columns without GPS
			// and 7 with it.
			Assert.Equal(new[] { 4, 7 }, new[] { CValuesHelpers.GetColumnCaptionStringsHST(dsh, false).Length, CValuesHelpers.GetColumnCaptionStringsHST(dsh, true).Length });
		}

		[Fact]
		public void GetColumnValueStringsHST_ListsNewestFirstWithOverloadAndRangeFlags()
		{
			CDataset ds = Rm2History();
			string[][] rows = CValuesHelpers.GetColumnValueStringsHST((CDatasetHeaderHST_RM2)ds.DatasetHeader, ds.SubDatasets, out byte[][] status, false);

			// The newest record comes first, numbered 3. An empty overload cell means not loaded.
			// The avg 1.5 and min 0.25 are formatted with prefixes like the other values.
			Assert.Equal(new[] { "3", "2021-03-05 14:00:02", "", "3.000 V/m", "1.500 V/m", "250.0 mV/m", "", "21.00 V/m", "500.0 mV/m", "50.00 mV/m" }, rows[0]);
			Assert.Equal(new[] { "2", "!", "25.00 V/m" }, new[] { rows[1][0], rows[1][2], rows[1][3] });
			Assert.Equal("1", rows[2][0]);
			// Each status array has one byte per column after Index and Date/Time, so byte i
			// belongs to caption i + 2. Byte 5 is MaxH (21 > 20) and byte 1 is MaxE (25 > 20).
			Assert.Equal(new byte[] { 0, 0, 0, 0, 0, CValuesHelpers.SignalOD, 0, 0 }, status[0]);
			Assert.Equal(new byte[] { 0, CValuesHelpers.SignalOD, 0, 0, 0, 0, 0, 0 }, status[1]);
			Assert.Equal(new byte[8], status[2]);
		}

		[Fact]
		public void GetColumnValueStringsHST_KeepsOnlyRowsInsideTheZoom()
		{
			CDataset ds = Rm2History();
			// Only the newer two records lie within the last 1.5 s of the 3 s period, so the
			// oldest row is dropped. This overload has no status output.
			ds.DatasetHeader.TempXMin = -1.5f;	// the last 1.5 s of a 3 s period
			string[][] rows = CValuesHelpers.GetColumnValueStringsHST((CDatasetHeaderHST_RM2)ds.DatasetHeader, ds.SubDatasets, false);
			Assert.Equal(new[] { "3", "2" }, Array.ConvertAll(rows, r => r[0]));
		}

		#endregion

		#region CValuesHelpers: spectra and peak history

		[Fact]
		public void GetColumnValueStringsLFSAndLFST_FlagTheBinsTheyList()
		{
			// Bins 0 and 1 lie before the first valid bin 3 and are not listed; bin 3 is over the 10 µT limit.
			float[] spectrum = { 50, 50, 5, 20 };
			CDatasetHeaderLFS lfs = new CDatasetHeaderLFS { FirstValidBinOfSpectrum = 3, FrequResolution = 1, Unit = teNBM.ResultUnit_uT, TempUnit = teNBM.ResultUnit_uT, TempXMin = 0, TempXMax = 10 };
			CDatasetHeaderLFST lfst = new CDatasetHeaderLFST { FirstValidBinOfSpectrum = 3, FrequResolution = 1, Unit = teNBM.ResultUnit_uT, TempUnit = teNBM.ResultUnit_uT, TempXMin = 0, TempXMax = 10 };
			// The LFS and LFST headers are set up identically and must give the same rows and
			// flags. Each listed bin has one status byte, and only the 20 µT value is flagged.
			CValuesHelpers.GetColumnValueStringsLFS(lfs, spectrum.Select(v => (CSubDataset)new CSubDatasetLFS { Spectrum = v }).ToList(), out byte[][] statusLFS, false);
			string[][] rows = CValuesHelpers.GetColumnValueStringsLFST(lfst, spectrum.Select(v => (CSubDataset)new CSubDatasetLFST { Spectrum = v }).ToList(), out byte[][] statusLFST, false);
			Assert.Equal(new[] { "1", "2" }, rows.Select(r => r[0]));
			Assert.Equal(new[] { new byte[] { 0 }, new byte[] { CValuesHelpers.SignalOD } }, statusLFS);
			Assert.Equal(new[] { new byte[] { 0 }, new byte[] { CValuesHelpers.SignalOD } }, statusLFST);
		}

		[Fact]
		public void GetColumnValueStringsWPH_FlagsTheRowsNewestFirst()
		{
			// Three 1 s segments; only the oldest is over the 10 µT limit. Rows list the newest first.
			CDatasetHeaderWPH dsh = new CDatasetHeaderWPH { HistoryTimeScaleWPeakMethod = 1, SampleRate = 1, TimeProgressCurrentSegment = 1, StoringDateTime = new DateTime(2021, 3, 5, 14, 0, 0),
				Unit = teNBM.ResultUnit_uT, TempUnit = teNBM.ResultUnit_uT, TempXMin = -10, TempXMax = 0 };
			// Sub-datasets are in oldest-first order, so the 20 µT record is listed last as row 1
			// and carries the flag. TempXMin = -10 keeps all three 1 s segments.
			List<CSubDataset> subs = new List<CSubDataset> { new CSubDatasetWPH { RssMax = 20 }, new CSubDatasetWPH { RssMax = 5 }, new CSubDatasetWPH { RssMax = 6 } };
			string[][] rows = CValuesHelpers.GetColumnValueStringsWPH(dsh, subs, out byte[][] status, false);
			Assert.Equal(new[] { "3", "2", "1" }, rows.Select(r => r[0]));
			Assert.Equal(new[] { new byte[] { 0 }, new byte[] { 0 }, new byte[] { CValuesHelpers.SignalOD } }, status);
		}

		#endregion

		#region TaskViewDatasetBase

		[Fact]
		public void DatasetHeaderView_FormatChangeShowsTheCorrectedTimeUntilDisposed()
		{
			// A continuous dataset stored at 23:59:59 whose first value lies 500 samples at 250 Hz later.
			CDatasetHeaderCON dsh = new CDatasetHeaderCON { DatasetFineType = teNBM.C1, SampleRate = 250, DeviceProductName = "NBM-550",
				StoringDateTime = new DateTime(2021, 3, 5, 23, 59, 59) };
			TaskViewDatasetBase view = new TaskViewDatasetBase();
			// The control is created before the dataset is shown, and the labels are found by name
			// afterwards.
			view.CreateControl();
			view.DatasetToDisplayChanged(new CDataset(dsh, new List<CSubDataset> { new CSubDatasetC1 { StoringTime = 500 } }));
			Label date = DeviceMemoryTests.All(view).OfType<Label>().Single(l => l.Name == "labelDate");
			Label time = DeviceMemoryTests.All(view).OfType<Label>().Single(l => l.Name == "labelTime");
			// Firing both format events makes the labels show the stored time plus 500 / 250 Hz =
			// 2 s. That carries 23:59:59 over midnight into the next day.
			CSharedObjects.OnTimeFormatChanged(EventArgs.Empty);
			CSharedObjects.OnDateFormatChanged(EventArgs.Empty);
			Assert.Equal(new[] { "2021-03-06", "00:00:01" }, new[] { date.Text, time.Text });

			// Once the view is disposed, the format events must no longer write into its labels,
			// so the cleared texts stay empty.
			view.Dispose();
			time.Text = date.Text = string.Empty;
			CSharedObjects.OnTimeFormatChanged(EventArgs.Empty);
			CSharedObjects.OnDateFormatChanged(EventArgs.Empty);
			Assert.Equal(new[] { "", "" }, new[] { date.Text, time.Text });
		}

		#endregion
	}
}
