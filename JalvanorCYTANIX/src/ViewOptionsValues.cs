using System;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// View options of the values table: unit, results format and GPS columns. The events fire on the user's changes only.
	/// </summary>
	public class ViewOptionsValues : UserControl
	{
		#region Members

		private Label m_LabelCaption = new Label(), m_LabelUnit = new Label(), m_LabelNumberFormat = new Label(), m_LabelCombiProbeUnit = new Label();
		private Combobox m_ComboboxUnit = new Combobox(), m_ComboboxNumberFormat = new Combobox();
		private CheckBox m_CheckBoxGPSData = new CheckBox();

		#endregion

		#region Construction

		/// <summary>
		/// Lays out the options one under the other.
		/// </summary>
		public ViewOptionsValues()
		{
			FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false };
			panel.Controls.AddRange(new Control[] { m_LabelCaption, m_LabelUnit, m_ComboboxUnit, m_LabelNumberFormat, m_ComboboxNumberFormat, m_LabelCombiProbeUnit, m_CheckBoxGPSData });
			Controls.Add(panel);
			m_ComboboxUnit.Height = m_ComboboxNumberFormat.Height = 23;
			m_ComboboxUnit.SelectedComboboxItemChanged += (s, e) => UnitChanged?.Invoke(this, EventArgs.Empty);
			m_ComboboxNumberFormat.SelectedComboboxItemChanged += (s, e) => NumberFormatChanged?.Invoke(this, EventArgs.Empty);
			m_CheckBoxGPSData.Click += (s, e) => GPSDataChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>
		/// Fills texts and choices from the dictionary.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			if (!DesignMode)
			{
				m_LabelCaption.Text = CDictionary.GetDictionaryEntry("labelUnitCaption");
				m_LabelUnit.Text = CDictionary.GetDictionaryEntry("labelUnit");
				m_LabelNumberFormat.Text = CDictionary.GetDictionaryEntry("labelNumberFormat");
				m_LabelCombiProbeUnit.Text = CDictionary.GetDictionaryEntry("labelCombiProbeUnit");
				m_CheckBoxGPSData.Text = CDictionary.GetDictionaryEntry("labelGPSData");
				teNBM eUnit = Unit, eNumberFormat = NumberFormat;
				m_ComboboxUnit.DataSource = Array.ConvertAll(new teNBM[] { teNBM.Nbm_V2_m2, teNBM.Nbm_A2_m2, teNBM.Nbm_W_m2, teNBM.Nbm_H },
					u => new CValueDisplayPair(u, CSharedObjects.GetUnitString(u)));
				m_ComboboxNumberFormat.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(teNBM.Nbm_FixedView, CDictionary.GetDictionaryEntry(teNBM.FixedNotation.ToString())),
					new CValueDisplayPair(teNBM.EngineeringNotation, CDictionary.GetDictionaryEntry(teNBM.EngineeringNotation.ToString())) };
				Unit = eUnit;
				NumberFormat = eNumberFormat;
			}
			base.OnLoad(e);
		}

		#endregion

		#region Properties and events

		/// <summary>The user chose another unit.</summary>
		public event EventHandler UnitChanged;
		/// <summary>The user chose another results format.</summary>
		public event EventHandler NumberFormatChanged;
		/// <summary>The user switched the GPS columns.</summary>
		public event EventHandler GPSDataChanged;

		private teNBM m_eUnit, m_eNumberFormat;

		/// <summary>Unit of the values.</summary>
		public teNBM Unit
		{
			get { return m_ComboboxUnit.SelectedValue is teNBM e ? e : m_eUnit; }
			set { m_eUnit = value; m_ComboboxUnit.SelectedValue = value; }
		}

		/// <summary>Results format: Nbm_FixedView or EngineeringNotation.</summary>
		public teNBM NumberFormat
		{
			get { return m_ComboboxNumberFormat.SelectedValue is teNBM e ? e : m_eNumberFormat; }
			set { m_eNumberFormat = value; m_ComboboxNumberFormat.SelectedValue = value; }
		}

		/// <summary>GPSDataVisible or GPSDataInvisible.</summary>
		public teNBM GPSData
		{
			get { return m_CheckBoxGPSData.Checked ? teNBM.GPSDataVisible : teNBM.GPSDataInvisible; }
			set { m_CheckBoxGPSData.Checked = value == teNBM.GPSDataVisible; }
		}

		/// <summary>Shows or hides the results format choice.</summary>
		public bool NumberFormatVisible
		{
			set { m_LabelNumberFormat.Visible = m_ComboboxNumberFormat.Visible = value; }
		}

		/// <summary>Shows or hides the combi probe unit line.</summary>
		public bool CombiProbeUnitVisible
		{
			set { m_LabelCombiProbeUnit.Visible = value; }
		}

		/// <summary>Shows or hides the GPS choice.</summary>
		public bool GPSDataVisible
		{
			set { m_CheckBoxGPSData.Visible = value; }
		}

		#endregion
	}
}
