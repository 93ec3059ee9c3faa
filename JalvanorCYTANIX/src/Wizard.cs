using System.Collections.Generic;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Dialog that shows a sequence of WizardStateBase steps. The steps read StartParameters, leave
	/// their result in ReturnValues and end the wizard with ChangeState(null).
	/// </summary>
	public class Wizard : Form
	{
		#region Members

		private Stack<WizardStateBase> m_States = new Stack<WizardStateBase>();
		private object[] m_aStartParameters;
		/// <summary>True once the wizard is closing; later ChangeState(null) calls do nothing.</summary>
		private bool m_fClosing;

		#endregion

		#region Construction

		public Wizard(string Caption, params object[] StartParameters)
		{
			this.Text = Caption;
			m_aStartParameters = StartParameters;
			this.ClientSize = new System.Drawing.Size(500, 360);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = this.MinimizeBox = this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Shown += delegate { if (m_States.Count > 0) m_States.Peek().BecomeActive(); };
		}

		#endregion

		#region Properties

		public object[] StartParameters
		{
			get { return m_aStartParameters; }
		}

		public object[] ReturnValues { get; set; }

		#endregion

		#region Methods

		/// <summary>
		/// Shows the wizard modally, starting with First; returns the ReturnValues the steps left.
		/// </summary>
		public static object[] ShowWizard(string Caption, WizardStateBase First, params object[] StartParameters)
		{
			using (Wizard wizard = new Wizard(Caption, StartParameters))
			{
				wizard.ChangeState(First);
				wizard.ShowDialog();
				return wizard.ReturnValues;
			}
		}

		/// <summary>
		/// Shows Next as the current step; null closes the wizard.
		/// </summary>
		public void ChangeState(WizardStateBase Next)
		{
			if (Next == null)
			{
				if (!m_fClosing)
				{
					m_fClosing = true;
					this.Close();
				}
				return;
			}
			ShowState(Next);
			m_States.Push(Next);
			if (this.Visible)
				Next.BecomeActive();
		}

		/// <summary>
		/// Goes back to the previous step.
		/// </summary>
		public void ChangeStateBack()
		{
			if (m_States.Count < 2)
				return;
			m_States.Pop();
			ShowState(m_States.Peek());
			m_States.Peek().BecomeActive();
		}

		private void ShowState(WizardStateBase State)
		{
			State.WizardOwner = this;
			this.Controls.Clear();
			this.Controls.Add(State);
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			if (!m_fClosing && m_States.Count > 0)
			{
				m_fClosing = true;
				e.Cancel = !m_States.Peek().OnWizardClosing();
				m_fClosing = !e.Cancel;
			}
			base.OnFormClosing(e);
		}

		#endregion
	}
}
