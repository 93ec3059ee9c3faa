using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Measurement task: live measurement through CMeasFlow; shows the live value and adds each history slot to a dataset in the Values view.
	/// </summary>
	public class TaskViewContainerMeas : TaskViewContainerCommBase
	{
		#region Members

		private const int m_nCmdQueueGroupID = 31;
		/// <summary>
		/// Sample rate in Hz, averaging time in s and history time scale in min (120 slots: 5 s each).
		/// </summary>
		private const int m_nSampleRate = 1, m_nAvgTime = 30, m_nHistoryTimeScale = 10;
		/// <summary>
		/// Toolbar group with the Start and Stop buttons and the live value.
		/// </summary>
		private ItemContainer ribbonBarMeas = new ItemContainer { Name = "ribbonBarMeas" };
		private ButtonItem buttonStartImmediately = new ButtonItem { Name = "buttonStartImmediately" }, buttonStop = new ButtonItem { Name = "buttonStop", Enabled = false };
		private LabelItem labelItemActValue = new LabelItem { Name = "labelItemActValue" };
		private TaskViewValuesDL m_ValuesView = new TaskViewValuesDL();
		private CMeasFlow m_MeasFlow = new CMeasFlow();
		/// <summary>
		/// Asks for a measurement value at the sample rate.
		/// </summary>
		private Timer m_TimerMeas = new Timer { Interval = 1000 / m_nSampleRate };
		private CGetProbeDataCmdRM2 m_GetProbeDataCmd = new CGetProbeDataCmdRM2();
		private CGetMeasurementCIBCmd m_GetMeasCmd = new CGetMeasurementCIBCmd();
		private CSetZeroCmd m_SetZeroCmd = new CSetZeroCmd();
		/// <summary>
		/// The history of the running measurement.
		/// </summary>
		protected CDataset m_Dataset;
		private bool m_fFirstMeas;

		#endregion

		#region Construction

		public TaskViewContainerMeas()
		{
			ribbonBarMeas.SubItems.AddRange(new BaseItem[] { buttonStartImmediately, buttonStop, labelItemActValue });
			m_GetProbeDataCmd.ResponseHandler = HandleProbeData;
			m_GetMeasCmd.ResponseHandler = HandleMeasurement;
			buttonStartImmediately.Click += (s, e) => CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetProbeDataCmd);
			buttonStop.Click += (s, e) => StopMeas();
			m_TimerMeas.Tick += (s, e) => CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetMeasCmd);
			m_MeasFlow.MeasFlowNewActData += v => labelItemActValue.Text = CDictionary.GetDictionaryEntry("Live-MeasText") + ": "
				+ CSharedObjects.TriadValueToString(v, teNBM.Nbm_V2_m2, teNBM.OK);
			m_MeasFlow.MeasFlowNewHistoryData += MeasFlow_NewHistoryData;
			m_MeasFlow.MeasFlowCmdZeroing += e => CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_SetZeroCmd);
			Load += (s, e) => CreateTabsAndShowTabControl(new TaskViewBase[] { m_ValuesView });
		}

		#endregion

		#region Overrides

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVCMeasCaption"); }
		}

		public override ItemContainer[] ToolBarGroups
		{
			get { return new ItemContainer[] { ribbonBarMeas, ribbonBarCommunication }; }
		}

		public override UserControl DockWindowViewOptionsContent
		{
			get { return m_ValuesView.DockWindowViewOptionsContent; }
		}

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			buttonStartImmediately.Text = CDictionary.GetDictionaryEntry(buttonStartImmediately.Name);
			buttonStop.Text = CDictionary.GetDictionaryEntry(buttonStop.Name);
			labelItemActValue.Text = CDictionary.GetDictionaryEntry("Live-MeasText");
		}

		protected override void RegisterToEvents()
		{
			base.RegisterToEvents();
			CSharedObjects.CommManager.Disconnected += (s, e) => StopMeas();
		}

		#endregion

		#region Measurement

		/// <summary>
		/// Probe data read: sets the measurement flow up in the order it needs, starts a new history dataset and the requests.
		/// </summary>
		protected void HandleProbeData(CResponse Resp)
		{
			CProbeDataRespRM2 probeData = (CProbeDataRespRM2)Resp;
			if (!probeData.SuccessfullyParsed)
				return;
			m_MeasFlow.SetSampleRate = m_nSampleRate;
			m_MeasFlow.SetProbeData(probeData);
			m_MeasFlow.SetFreqCorr(teNBM.OFF, 0);
			m_MeasFlow.Set_AvgTime(m_nAvgTime);
			m_MeasFlow.SetHistory_TimeScale(m_nHistoryTimeScale * 60);
			m_MeasFlow.Set_ResultTyp(teNBM.NBM_LIVE_MEAS_RMS);
			m_MeasFlow.ZeroingIni(true);

			CDatasetHeaderHST_RM2 dsh = new CDatasetHeaderHST_RM2 { DatasetFineType = teNBM.HRM, StoringDateTime = DateTime.Now, SampleRate = m_nSampleRate,
				AvgTime = m_nAvgTime, HistoryTimeScale = m_nHistoryTimeScale, DeviceType = CSharedObjects.ConnectedDeviceType, StandardName = probeData.StandardName,
				DeviceProductName = CSharedObjects.ConnectedDeviceProductName, DeviceSerialNumber = CSharedObjects.ConnectedDeviceSerialNumber,
				PartNumber = CSharedObjects.ConnectedDevicePartNumber, ProbeProductName = CSharedObjects.ConnectedProbeProductName, ProbeSerialNumber = probeData.SerialNumber,
				Unit = teNBM.Nbm_V2_m2, FirstDisplayUnit = teNBM.Nbm_V2_m2, ProbeEmaxA = probeData.ProbePartA.Emax };
			m_Dataset = new CDataset(dsh, new List<CSubDataset>());
			CValuesChartHelpers.ResetTempValues(dsh);
			CValuesChartHelpers.AssignDatasetZoom100Percent(m_Dataset, true);
			m_ValuesView.DatasetToDisplayChanged(m_Dataset);

			m_fFirstMeas = true;
			m_TimerMeas.Start();
			buttonStartImmediately.Enabled = false;
			buttonStop.Enabled = true;
		}

		/// <summary>
		/// Feeds one measurement value to the measurement flow.
		/// </summary>
		protected void HandleMeasurement(CResponse Resp)
		{
			CMeasurementCIBResp meas = (CMeasurementCIBResp)Resp;
			if (!meas.SuccessfullyParsed || !m_TimerMeas.Enabled)
				return;
			CMeasFlow.sFLOW_VALUE_CIB sFlowVal = new CMeasFlow.sFLOW_VALUE_CIB { rdResult1 = meas.Result1, rdResult2 = meas.Result2, rdResult3 = meas.Result3,
				eStopFlag = meas.StopFlag, eZeroFlag = meas.ZeroFlag, fTimerRunning = false };
			m_MeasFlow.GetMeasDataCIB(ref sFlowVal, m_fFirstMeas);
			m_fFirstMeas = false;
		}

		/// <summary>
		/// A history slot is ready: it is added to the dataset, which the Values view shows again.
		/// </summary>
		private void MeasFlow_NewHistoryData(EventArgs e)
		{
			CSubDatasetHST_RM2 subHST = null;
			CMeasFlow.sDATA_HISTORY_HEADER_TEMP sHST;
			m_MeasFlow.GetSubDataSetHST_RM2(ref subHST, out sHST);
			subHST.TimeStamp = sHST.StoringDateTime;
			subHST.OverloadE = subHST.OverloadH = teNBM.OVL_Not_Loaded;
			m_Dataset.SubDatasets.Add(subHST);
			m_ValuesView.DatasetToDisplayChanged(m_Dataset);
		}

		private void StopMeas()
		{
			m_TimerMeas.Stop();
			buttonStartImmediately.Enabled = true;
			buttonStop.Enabled = false;
		}

		#endregion
	}
}
