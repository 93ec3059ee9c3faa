/*
 * Builds one wizard step as a docked user control: a white header with two text lines, a fill
 * panel for the step's own controls, and a row of Back, Next and Cancel buttons. The owning Wizard
 * sets WizardOwner when it shows the step. Back hands control to the owner's ChangeStateBack, and
 * Cancel by default ends the wizard. Next does nothing unless a subclass overrides OnNextClicked.
 * Button texts come from the dictionary when the control loads.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// One step of a Wizard: a header with two lines of text, the step's own controls in panelMain
	/// and the Back, Next and Cancel buttons.
	/// </summary>
	public class WizardStateBase : UserControl
	{
		#region Members

		protected Panel panelMain = new Panel();
		private Label m_labelHeader1 = new Label();
		private Label m_labelHeader2 = new Label();
		private Button m_buttonBack = new Button();
		private Button m_buttonNext = new Button();
		private Button m_buttonCancel = new Button();
		private Wizard m_WizardOwner;

		#endregion

		#region Construction

		public WizardStateBase()
		{
			Panel panelHeader = new Panel();
			panelHeader.Dock = DockStyle.Top;
			panelHeader.Height = 56;
			panelHeader.BackColor = Color.White;
			m_labelHeader1.Font = new Font(this.Font, FontStyle.Bold);
			m_labelHeader1.SetBounds(12, 8, 460, 18);
			m_labelHeader2.SetBounds(24, 28, 450, 26);
			panelHeader.Controls.Add(m_labelHeader1);
			panelHeader.Controls.Add(m_labelHeader2);
			FlowLayoutPanel panelButtons = new FlowLayoutPanel();
			panelButtons.Dock = DockStyle.Bottom;
			panelButtons.Height = 36;
			panelButtons.FlowDirection = FlowDirection.RightToLeft;
			// With right-to-left flow the first added control sits at the right edge, so Cancel
			// ends up rightmost and Back leftmost.
			panelButtons.Controls.AddRange(new Control[] { m_buttonCancel, m_buttonNext, m_buttonBack });
			// The owner ignores Back while fewer than two steps are stacked.
			m_buttonBack.Click += delegate { m_WizardOwner.ChangeStateBack(); };
			m_buttonNext.Click += delegate { OnNextClicked(); };
			m_buttonCancel.Click += delegate { OnCancelClicked(); };
			panelMain.Dock = DockStyle.Fill;
			// panelMain is added first so it is docked last and fills only the space the header
			// and button row leave.
			this.Controls.Add(panelMain);
			this.Controls.Add(panelButtons);
			this.Controls.Add(panelHeader);
			this.Dock = DockStyle.Fill;
		}

		#endregion

		#region Properties

		/// <summary>The wizard showing this step.</summary>
		public Wizard WizardOwner
		{
			get { return m_WizardOwner; }
			set { m_WizardOwner = value; }
		}
		public string HeaderText1 { set { m_labelHeader1.Text = value; } }
		public string HeaderText2 { set { m_labelHeader2.Text = value; } }
		public bool ButtonBackEnabled { set { m_buttonBack.Enabled = value; } }
		public bool ButtonBackVisible { set { m_buttonBack.Visible = value; } }
		public bool ButtonNextEnabled { set { m_buttonNext.Enabled = value; } }
		public bool ButtonCancelEnabled
		{
			get { return m_buttonCancel.Enabled; }
			set { m_buttonCancel.Enabled = value; }
		}
		public string ButtonNextText { set { m_buttonNext.Text = value; } }
		public string ButtonCancelText { set { m_buttonCancel.Text = value; } }

		#endregion

		#region Methods

		public void ButtonCancelFocus()
		{
			this.ActiveControl = m_buttonCancel;
		}

		public void ButtonCancelPerformClick()
		{
			m_buttonCancel.PerformClick();
		}

		/// <summary>
		/// Called by the wizard each time this step is shown.
		/// </summary>
		public virtual void BecomeActive()
		{
		}

		/// <summary>
		/// Called when the user closes the wizard window; false keeps it open.
		/// </summary>
		public virtual bool OnWizardClosing()
		{
			return true;
		}

		/// <summary>
		/// Overrides can set their own texts and should call this base method to keep the button
		/// captions.
		/// </summary>
		protected virtual void AssignMultilingualTexts()
		{
			m_buttonBack.Text = CDictionary.GetDictionaryEntry("buttonWizardBack");
			m_buttonNext.Text = CDictionary.GetDictionaryEntry("buttonWizardNext");
			m_buttonCancel.Text = CDictionary.GetDictionaryEntry("buttonWizardCancel");
		}

		protected virtual void OnNextClicked()
		{
		}

		/// <summary>
		/// Closes the wizard.
		/// </summary>
		protected virtual void OnCancelClicked()
		{
			// ChangeState(null) marks the wizard as closing before it closes, so OnWizardClosing
			// is not asked in this path.
			m_WizardOwner.ChangeState(null);
		}

		/// <summary>
		/// Button texts set through the properties before loading are replaced here by the
		/// dictionary entries.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			if (!this.DesignMode)
				AssignMultilingualTexts();
			base.OnLoad(e);
		}

		#endregion
	}
}
