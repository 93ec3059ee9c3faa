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
