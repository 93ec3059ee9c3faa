using System.Drawing;

namespace Jalvanor.Properties
{
	/// <summary>
	/// The program's images and icons: blank placeholders of the right types, each made once.
	/// </summary>
	internal static class Resources
	{
		#region Icons

		internal static readonly Icon connect_32 = BlankIcon(), disconn_32 = BlankIcon();

		#endregion

		#region Images

		internal static readonly Image JalvanorLogo = new Bitmap(154, 65), CSV_Export = new Bitmap(32, 32), Word_32 = new Bitmap(32, 32),
			Open_with_Excel = new Bitmap(32, 32), Save = new Bitmap(32, 32), Delete_321 = new Bitmap(32, 32), Screen2Clip = new Bitmap(32, 32),
			Screen2Printer = new Bitmap(32, 32), Report_Wizard = new Bitmap(32, 32), PrintPreview = new Bitmap(32, 32),
			EmptyDownloadImage = new Bitmap(320, 256), EmptyDownloadImage520 = new Bitmap(128, 64);

		#endregion

		#region Helpers

		/// <summary>
		/// A blank 32 x 32 icon.
		/// </summary>
		private static Icon BlankIcon()
		{
			using (Bitmap bmp = new Bitmap(32, 32))
				return Icon.FromHandle(bmp.GetHicon());
		}

		#endregion
	}
}
