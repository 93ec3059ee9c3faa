using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Message box with an OK button.
	/// </summary>
	public static class OKBox
	{
		#region Types

		/// <summary>Icon shown beside the text.</summary>
		public enum teIcon { INFORMATION, Info, Error, Hand }

		#endregion

		#region Show

		/// <summary>
		/// Shows Text under Caption with the given icon and waits for OK.
		/// </summary>
		public static DialogResult ShowDialog(string Text, string Caption, teIcon Icon)
		{
			MessageBoxIcon mbi = Icon == teIcon.Error ? MessageBoxIcon.Error : Icon == teIcon.Hand ? MessageBoxIcon.Hand : MessageBoxIcon.Information;
			return MessageBox.Show(Text, Caption, MessageBoxButtons.OK, mbi);
		}

		#endregion
	}
}
