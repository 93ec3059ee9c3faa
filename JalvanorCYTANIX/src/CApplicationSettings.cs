using System;
using System.IO;
using System.Reflection;
using System.Xml.Linq;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Application settings: static properties with their defaults, kept in one XML file in the user's application data folder.
	/// </summary>
	public static class CApplicationSettings
	{
		#region Members

		/// <summary>
		/// Full path of the settings file.
		/// </summary>
		public static string SettingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CYTANIX", "Settings.xml");

		#endregion

		#region Settings

		/// <summary>Date format.</summary>
		public static string DateFormat { get; set; } = "yyyy-MM-dd";
		/// <summary>Time format.</summary>
		public static string TimeFormat { get; set; } = "HH:mm:ss";
		/// <summary>Date and time format.</summary>
		public static string DateAndTimeFormat { get; set; } = "yyyy-MM-dd HH:mm:ss";
		/// <summary>GPS format: "DEGDEC", "MINDEC" or "DMS".</summary>
		public static string GPSFormat { get; set; } = "DEGDEC";
		/// <summary>GPS altitude unit: "Meter", "Feet" or "Yard".</summary>
		public static string GPSAltitudeUnit { get; set; } = "Meter";
		/// <summary>COM port selected by the user ("Auto Scan" for automatic).</summary>
		public static string SelectedCOMPort { get; set; } = "Auto Scan";
		/// <summary>Last COM port a connection succeeded on.</summary>
		public static string LastSuccessfulCOMPort { get; set; } = "";
		/// <summary>Warn when a calibration is due.</summary>
		public static bool WarnCalibration { get; set; } = true;
		/// <summary>Days before the calibration due date from which the warning shows.</summary>
		public static int WarnDaysBeforeCal { get; set; } = 30;
		/// <summary>Auto-zero interval of the live measurement in seconds (0: off).</summary>
		public static int LiveMeasAutoZeroInterval { get; set; } = 0;
		/// <summary>Folder of the device setup files.</summary>
		public static string DirectoryDeviceSetups { get; set; } = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
		/// <summary>Show the GPS columns of the sub-datasets.</summary>
		public static bool GPSDataSubDatasetsVisible { get; set; } = true;
		/// <summary>Fill in the site of a dataset from the nearest known site.</summary>
		public static bool GPSSiteDataAutoFill { get; set; } = false;
		/// <summary>Radius within which a known site is taken, in metres.</summary>
		public static double GPSSiteAutoFillRadius { get; set; } = 100;
		/// <summary>Report the values table.</summary>
		public static bool PrintReportTableValues { get; set; } = true;
		/// <summary>Position of the values section in the report.</summary>
		public static int PrintReportTableValuesOrder { get; set; } = 2;
		/// <summary>Report the device information.</summary>
		public static bool PrintReportDeviceInfo { get; set; } = true;
		/// <summary>Report the calibration due dates.</summary>
		public static bool PrintReportCalDueDate { get; set; } = true;
		/// <summary>Report the location.</summary>
		public static bool PrintReportLocation { get; set; } = true;
		/// <summary>Report the comment.</summary>
		public static bool PrintReportComment { get; set; } = true;
		/// <summary>Position of the information section in the report.</summary>
		public static int PrintReportInfoOrder { get; set; } = 1;
		/// <summary>The dataset archive file.</summary>
		public static string DatasetArchiveFile { get; set; } = Path.Combine(Path.GetDirectoryName(SettingsFile), "Datasets.rmd");

		#endregion

		#region Load / Save

		/// <summary>
		/// Reads the settings file; settings missing in it keep their defaults.
		/// </summary>
		public static void Load()
		{
			if (!File.Exists(SettingsFile))
				return;
			foreach (XElement xe in XDocument.Load(SettingsFile).Root.Elements())
			{
				PropertyInfo pi = typeof(CApplicationSettings).GetProperty(xe.Name.LocalName);
				if (pi != null)
					pi.SetValue(null, Convert.ChangeType(xe.Value, pi.PropertyType, System.Globalization.CultureInfo.InvariantCulture));
			}
		}

		/// <summary>
		/// Writes all settings to the settings file.
		/// </summary>
		public static void Save()
		{
			XElement xeRoot = new XElement("Settings");
			foreach (PropertyInfo pi in typeof(CApplicationSettings).GetProperties(BindingFlags.Public | BindingFlags.Static))
				xeRoot.Add(new XElement(pi.Name, Convert.ToString(pi.GetValue(null), System.Globalization.CultureInfo.InvariantCulture)));
			Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile));
			new XDocument(xeRoot).Save(SettingsFile);
		}

		#endregion
	}
}
