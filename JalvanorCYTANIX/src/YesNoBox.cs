using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Message box asking a question with Yes and No buttons.
	/// </summary>
	public static class YesNoBox
	{
		#region Types

		/// <summary>Button that has the focus when the box opens.</summary>
		public enum teDefaultButton { First, Second }

		#endregion

		#region Show

		/// <summary>
		/// Shows Text under Caption with Yes as the default button; returns Yes or No.
		/// </summary>
		public static DialogResult ShowDialog(string Text, string Caption)
		{
			return ShowDialog(Text, Caption, teDefaultButton.First);
		}

		/// <summary>
		/// Shows Text under Caption with the given default button; returns Yes or No.
		/// </summary>
		public static DialogResult ShowDialog(string Text, string Caption, teDefaultButton DefaultButton)
		{
			return MessageBox.Show(Text, Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question,
				DefaultButton == teDefaultButton.Second ? MessageBoxDefaultButton.Button2 : MessageBoxDefaultButton.Button1);
		}

		#endregion
	}
}
