using System;
using System.Data;
using System.IO;
using System.Xml.Linq;
using Jalvanor.CYTANIX;

namespace Jalvanor.Site
{
	/// <summary>The site list changed.</summary>
	public delegate void SitesModifiedDelegate(EventArgs e);

	/// <summary>
	/// Known sites (name and GPS position) for filling in the address of a dataset from its
	/// position.
	/// </summary>
	public static class CSiteAutoFill
	{
		#region Members

		/// <summary>The sites: columns Site, Latitude and Longitude (degrees).</summary>
		private static DataTable m_Sites = CreateSitesTable();
		/// <summary>Write time of the site list file when it was read.</summary>
		private static DateTime m_dtSitesFileRead;

		/// <summary>
		/// The site list in the settings folder: a root element holding
		/// &lt;Site Name="..." Latitude="..." Longitude="..."/&gt; elements (degrees).
		/// </summary>
		public static string SitesFile = Path.Combine(Path.GetDirectoryName(CApplicationSettings.SettingsFile), "Sites.xml");

		public static event SitesModifiedDelegate SitesModified;

		#endregion

		#region Methods

		private static DataTable CreateSitesTable()
		{
			DataTable dt = new DataTable("Sites");
			dt.Columns.Add("Site", typeof(string));
			dt.Columns.Add("Latitude", typeof(double));
			dt.Columns.Add("Longitude", typeof(double));
			return dt;
		}

		/// <summary>
		/// Reads the site list file again if it changed since it was read; without a file there
		/// are no sites.
		/// </summary>
		private static void LoadSites()
		{
			DateTime dtFile = File.GetLastWriteTimeUtc(SitesFile);
			if (dtFile == m_dtSitesFileRead)
				return;
			m_dtSitesFileRead = dtFile;
			m_Sites.Rows.Clear();
			if (File.Exists(SitesFile))
				foreach (XElement xe in XDocument.Load(SitesFile).Root.Elements("Site"))
					m_Sites.Rows.Add((string)xe.Attribute("Name"), (double)xe.Attribute("Latitude"), (double)xe.Attribute("Longitude"));
		}

		/// <summary>
		/// Returns the site nearest to the position if it lies within Radius metres, else null.
		/// </summary>
		public static DataRow GetNearestSite(double Latitude, double Longitude, double Radius)
		{
			LoadSites();
			DataRow drNearest = null;
			double rDistMin = Radius;
			foreach (DataRow dr in m_Sites.Rows)
			{
				double rDist = GetDistance(Latitude, Longitude, (double)dr["Latitude"], (double)dr["Longitude"]);
				if (rDist <= rDistMin)
				{
					rDistMin = rDist;
					drNearest = dr;
				}
			}
			return drNearest;
		}

		/// <summary>
		/// Great circle distance in metres between two positions given in degrees.
		/// </summary>
		private static double GetDistance(double Lat1, double Lon1, double Lat2, double Lon2)
		{
			double rRad = Math.PI / 180;
			double a = Math.Pow(Math.Sin((Lat2 - Lat1) * rRad / 2), 2) + Math.Cos(Lat1 * rRad) * Math.Cos(Lat2 * rRad) * Math.Pow(Math.Sin((Lon2 - Lon1) * rRad / 2), 2);
			return 2 * 6371000 * Math.Asin(Math.Sqrt(a));
		}

		#endregion
	}
}
