using System;
using DevComponents.DotNetBar;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Configuration task: the setups view with the Read, Send, Save and Open buttons of the "Device Data" group.
	/// </summary>
	public class TaskViewContainerConfig : TaskViewContainerCommBase
	{
		#region Members

		/// <summary>
		/// Toolbar group with the transfer buttons.
		/// </summary>
		private ItemContainer ribbonBarTransfer = new ItemContainer { Name = "ribbonBarTransfer" };
		/// <summary>
		/// Transfer buttons.
		/// </summary>
		private ButtonItem buttonItemReadFromDevice = new ButtonItem { Name = "buttonItemReadFromDevice" }, buttonItemSendToDevice = new ButtonItem { Name = "buttonItemSendToDevice" },
			buttonItemSave = new ButtonItem { Name = "buttonItemSave" }, buttonItemOpen = new ButtonItem { Name = "buttonItemOpen" };
		/// <summary>
		/// The configuration views.
		/// </summary>
		private TaskViewConfigBase[] m_aTaskViews = { new TaskViewSetups() };

		#endregion

		#region Construction

		/// <summary>
		/// Wires the views' four Enable/IsEnabled delegate pairs to the buttons and routes the clicks to the selected view.
		/// </summary>
		public TaskViewContainerConfig()
		{
			ribbonBarTransfer.SubItems.AddRange(new BaseItem[] { buttonItemReadFromDevice, buttonItemSendToDevice, buttonItemSave, buttonItemOpen });
			foreach (TaskViewConfigBase view in m_aTaskViews)
			{
				view.EnableReadFromDeviceControl = f => buttonItemReadFromDevice.Enabled = f;
				view.IsReadFromDeviceControlEnabled = () => buttonItemReadFromDevice.Enabled;
				view.EnableSendToDeviceControl = f => buttonItemSendToDevice.Enabled = f;
				view.IsSendToDeviceControlEnabled = () => buttonItemSendToDevice.Enabled;
				view.EnableSaveControl = f => buttonItemSave.Enabled = f;
				view.IsSaveControlEnabled = () => buttonItemSave.Enabled;
				view.EnableOpenControl = f => buttonItemOpen.Enabled = f;
				view.IsOpenControlEnabled = () => buttonItemOpen.Enabled;
			}
			buttonItemReadFromDevice.Click += (s, e) => ((TaskViewConfigBase)SelectedTaskView).ReadFromDevice();
			buttonItemSendToDevice.Click += (s, e) => ((TaskViewConfigBase)SelectedTaskView).SendToDevice();
			buttonItemSave.Click += (s, e) => ((TaskViewConfigBase)SelectedTaskView).Save();
			buttonItemOpen.Click += (s, e) => ((TaskViewConfigBase)SelectedTaskView).Open();
			Load += (s, e) => CreateTabsAndShowTabControl(m_aTaskViews);
		}

		#endregion

		#region Overrides

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVCConfigCaption"); }
		}

		public override ItemContainer[] ToolBarGroups
		{
			get { return new ItemContainer[] { ribbonBarTransfer, ribbonBarCommunication }; }
		}

		/// <summary>
		/// Passes a start argument to the views; the first that takes it is selected.
		/// </summary>
		public override bool ProcessStartArg(string StartArg)
		{
			foreach (TaskViewConfigBase view in m_aTaskViews)
				if (view.ProcessStartArg(StartArg))
				{
					SelectedTaskView = view;
					return true;
				}
			return false;
		}

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			foreach (BaseItem item in ribbonBarTransfer.SubItems)
				item.Text = CDictionary.GetDictionaryEntry(item.Name);
		}

		#endregion
	}
}
