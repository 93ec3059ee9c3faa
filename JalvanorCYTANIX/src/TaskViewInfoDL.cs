/*
 * Lets the user edit the displayed dataset's text comment and address, and view and add its
 * images. Both text boxes write each change straight into m_DatasetToDisplay, so code that fills
 * them must clear that field first. Images are kept in the dataset as raw file bytes and redrawn
 * by ShowImages after each dataset switch or added file.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Info view of the datalogger task: edits text comment, address and images of the dataset. The
	/// edits go into the dataset, whose change events the task container follows.
	/// </summary>
	public class TaskViewInfoDL : TaskViewDatasetBase
	{
		#region Members

		private Label m_labelComment = new Label();
		private TextBox m_textBoxComment = new TextBox();
		private Label m_labelAddress = new Label();
		private TextBox m_textBoxAddress = new TextBox();
		private Button m_buttonImageAddFile = new Button();
		/// <summary>The dataset's images.</summary>
		private FlowLayoutPanel m_panelImages = new FlowLayoutPanel();

		#endregion

		#region Construction

		public TaskViewInfoDL()
		{
			m_textBoxComment.Multiline = true;
			m_textBoxComment.Height = 80;
			// While m_DatasetToDisplay is null these handlers write nothing, so code can fill the
			// boxes without touching any dataset.
			m_textBoxComment.TextChanged += delegate { if (m_DatasetToDisplay != null) m_DatasetToDisplay.TextComment = m_textBoxComment.Text; };
			m_textBoxAddress.TextChanged += delegate { if (m_DatasetToDisplay != null) m_DatasetToDisplay.Address = m_textBoxAddress.Text; };
			m_buttonImageAddFile.AutoSize = true;
			m_buttonImageAddFile.Click += new EventHandler(buttonImageAddFile_Click);
			m_panelImages.AutoScroll = true;
			Panel panelInfo = new Panel();
			panelInfo.Dock = DockStyle.Fill;
			panelInfo.Padding = new Padding(5);
			// Listed from bottom to top: docking places the last control of the collection first,
			// so the comment label ends up on top and the images panel last.
			Control[] aControls = new Control[] { m_panelImages, m_buttonImageAddFile, m_textBoxAddress, m_labelAddress, m_textBoxComment, m_labelComment };
			foreach (Control ctrl in aControls)
				ctrl.Dock = DockStyle.Top;
			// The images panel overrides the Top set in the loop and fills the height the stacked
			// controls leave.
			m_panelImages.Dock = DockStyle.Fill;
			panelInfo.Controls.AddRange(aControls);
			this.Controls.Add(panelInfo);
			panelInfo.BringToFront();
			// Starts in the empty state: boxes cleared and disabled, the message shown and the
			// no-image label in the panel.
			DatasetToDisplayChanged(null);
		}

		#endregion

		#region Properties

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVInfoCaption"); }
		}

		#endregion

		#region Methods

		public override void DatasetToDisplayChanged(CDataset Dataset)
		{
			// The boxes show the new dataset before their change handlers can write into it.
			m_DatasetToDisplay = null;
			m_textBoxComment.Text = Dataset == null ? "" : Dataset.TextComment;
			m_textBoxAddress.Text = Dataset == null ? "" : Dataset.Address;
			base.DatasetToDisplayChanged(Dataset);
			// Without a dataset only the message shows.
			LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
			LabelMsgsVisible = Dataset == null;
			DatasetHeaderVisible = Dataset != null;
			// With the button disabled when there is no dataset, its click handler never reaches
			// AddImage without one.
			m_textBoxComment.Enabled = m_textBoxAddress.Enabled = m_buttonImageAddFile.Enabled = Dataset != null;
			ShowImages();
		}

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			m_labelComment.Text = CDictionary.GetDictionaryEntry("labelDSInfoComment");
			m_labelAddress.Text = CDictionary.GetDictionaryEntry("labelDSInfoLocation");
			m_buttonImageAddFile.Text = CDictionary.GetDictionaryEntry("buttonItemImageAddFile");
		}

		/// <summary>
		/// Shows the images of the dataset, or the text for none.
		/// </summary>
		private void ShowImages()
		{
			m_panelImages.Controls.Clear();
			if (m_DatasetToDisplay == null || !m_DatasetToDisplay.HasImages)
			{
				m_panelImages.Controls.Add(new Label { Text = CDictionary.GetDictionaryEntry("labelDSInfoNoImage"), AutoSize = true });
				return;
			}
			// Each stored byte array is decoded into an image and zoomed into a 200 by 150 box;
			// the flow panel wraps the boxes and scrolls when they overflow.
			foreach (byte[] abImage in m_DatasetToDisplay.Images)
				m_panelImages.Controls.Add(new PictureBox { Image = Image.FromStream(new MemoryStream(abImage)), SizeMode = PictureBoxSizeMode.Zoom, Size = new Size(200, 150) });
		}

		#endregion

		#region Event handling

		private void buttonImageAddFile_Click(object sender, EventArgs e)
		{
			using (OpenFileDialog dlg = new OpenFileDialog())
			{
				// Two filter entries: common image extensions first, then all files.
				dlg.Filter = "Images|*.bmp;*.jpg;*.jpeg;*.png;*.gif|*.*|*.*";
				if (dlg.ShowDialog(this) != DialogResult.OK)
					return;
				m_DatasetToDisplay.AddImage(File.ReadAllBytes(dlg.FileName));
			}
			// Redraws the whole image list so the new image appears; a cancelled dialog returns
			// before this.
			ShowImages();
		}

		#endregion
	}
}
