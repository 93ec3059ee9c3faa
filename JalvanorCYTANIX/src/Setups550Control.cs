using System;
using System.Windows.Forms;
using Jalvanor.Setup.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Setups of an NBM-550 opened from a setup file, saved back to a file.
	/// </summary>
	public class Setups550Control : UserControl
	{
		#region Members

		public TaskViewSetups.teSetupsDisplayState SetupsDisplayState;
		public TaskViewSetups Owner;
		private CSetup550[] m_aSetups550;
		/// <summary>Firmware version of the shown setups, passed to SaveSetups.</summary>
		private Version m_DisplayedSetupsFWVersion;
		/// <summary>One row per command of the shown setups: setup number, SCPI command, value.</summary>
		private ListView m_ListViewSetups = new ListView { Dock = DockStyle.Fill, View = View.Details, HeaderStyle = ColumnHeaderStyle.None, FullRowSelect = true, BackColor = System.Drawing.Color.White };

		#endregion

		#region Construction

		public Setups550Control()
		{
			m_ListViewSetups.Columns.Add(string.Empty, 60);
			m_ListViewSetups.Columns.Add(string.Empty, 300);
			m_ListViewSetups.Columns.Add(string.Empty, 300);
			Controls.Add(m_ListViewSetups);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Takes the setups of a file and shows their commands and values.
		/// </summary>
		public void Open(CSetup550[] Setups, Version FWVersion)
		{
			m_aSetups550 = Setups;
			m_DisplayedSetupsFWVersion = FWVersion;
			m_ListViewSetups.Items.Clear();
			for (int i = 0; i < Setups.Length; i++)
				for (int j = 0; j < Setups[i].GetSetupLength(CSetup550Version.teReadWritePos.eREAD_WRITE_DATA); j++)
				{
					string strCmd, strValue;
					Setups[i].GetValue(j, out strCmd, out strValue);
					m_ListViewSetups.Items.Add(new ListViewItem(new string[] { (i + 1).ToString(), strCmd, strValue }));
				}
			SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.LOADED_SETUP;
			Owner.DisplayingSetup(this);
		}

		/// <summary>
		/// Saves the shown setups with the product prefix "550_" in the file name.
		/// </summary>
		public void Save(string FileName)
		{
			CSetupSet.SaveSetups(CSetupSet.InsertProductNameInPath(FileName, "550_"), m_aSetups550, false, m_DisplayedSetupsFWVersion);
		}

		/// <summary>
		/// Only setups read from the device are dropped; setups loaded from a file stay.
		/// </summary>
		public void ClearReadOutSetups()
		{
			if (SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP)
				SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.NO_SETUP;
		}

		#endregion
	}
}
