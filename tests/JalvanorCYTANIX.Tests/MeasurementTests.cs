/*
 * Tests the live measurement path with no meter attached. Replies are made by setting RespString
 * on a response the command itself creates. They are fed through a TaskViewContainerMeas subclass,
 * or samples go straight into a CMeasFlow built by Flow. The tests check history min/avg/max, when
 * auto-zero fires, the average over a full window, setup changes from inside a flow event and
 * setup at a higher sample rate.
 */
using System;
using System.Globalization;
using System.Threading.Tasks;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// Live measurement: meter replies through the Measurement task into CMeasFlow, its history records and zeroing.
	/// </summary>
	public class MeasurementTests
	{
		/// <summary>
		/// Probe data reply shared by the task test and Flow; it must parse into a
		/// CProbeDataRespRM2 for the cast in Flow to hold.
		/// </summary>
		const string ProbeData = "90,4,\"RM2-EH\",\"RM2 probe\",\"B-0345\",04.07.23,\"DATE(04.07.23, 08:00:00)\",NO,\"ICNIRP 1998\","
			+ "E,1E6,4E10,200,0.2,4.98E-06,-1.38E-05,-0.0123,0.0609,1.128,1.0,1.5,3,1E6,1.0,1E9,1.05,4E10,1.1,"
			+ "H,1E6,1E9,200,0.2,4.98E-06,-1.38E-05,-0.0123,0.0609,1.128,1.0,1.5,3,1E6,1.0,1E9,1.05,1E9,1.1";

		/// <summary>
		/// Calls the base class's handlers directly and exposes its m_Dataset, so replies can be
		/// injected without a communication manager.
		/// </summary>
		sealed class CMeasTask : TaskViewContainerMeas
		{
			public CDataset Dataset { get { return m_Dataset; } }

			/// <summary>
			/// Probe data replies go to HandleProbeData and every other reply to HandleMeasurement.
			/// </summary>
			public void Feed(CCommand Cmd, string strReply)
			{
				CResponse resp = Reply(Cmd, strReply);
				if (resp is CProbeDataRespRM2)
					HandleProbeData(resp);
				else
					HandleMeasurement(resp);
			}
		}

		/// <summary>
		/// The command picks the response type, which is what lets callers cast the result to the
		/// matching response class.
		/// </summary>
		static CResponse Reply(CCommand Cmd, string Reply)
		{
			CResponse resp = Cmd.GetNewResponse();
			resp.RespString = Reply;
			return resp;
		}

		/// <summary>
		/// H is E / 377 and the invariant culture keeps '.' as decimal point; E = 377 gives
		/// "377,1,0.0,NO,NBM_ZERO_NO,87".
		/// </summary>
		static string Meas(double E)
		{
			return string.Format(CultureInfo.InvariantCulture, "{0},{1},0.0,NO,NBM_ZERO_NO,87", E, E / 377);
		}

		/// <summary>
		/// A flow set up as the task does it; the history slot covers HistorySeconds * Hz / 120 samples.
		/// </summary>
		static CMeasFlow Flow(int Hz, int HistorySeconds)
		{
			CMeasFlow flow = new CMeasFlow();
			flow.SetSampleRate = Hz;
			flow.SetProbeData((CProbeDataRespRM2)Reply(new CGetProbeDataCmdRM2(), ProbeData));
			flow.SetFreqCorr(teNBM.OFF, 0);
			flow.Set_AvgTime(30);
			flow.SetHistory_TimeScale(HistorySeconds);
			flow.Set_ResultTyp(teNBM.NBM_LIVE_MEAS_RMS);
			return flow;
		}

		static void Sample(CMeasFlow Flow, double E)
		{
			// Same E and E / 377 pair as Meas, handed to the flow without going through a reply
			// string.
			CMeasFlow.sFLOW_VALUE_CIB val = new CMeasFlow.sFLOW_VALUE_CIB { rdResult1 = E, rdResult2 = E / 377, eStopFlag = teNBM.NO, eZeroFlag = teNBM.NBM_ZERO_NO };
			Flow.GetMeasDataCIB(ref val, false);
		}

		[Fact]
		public void TaskTurnsMeasurementRepliesIntoHistoryRecordsOfTheirMinAvgMax()
		{
			MainForm.InitSharedObjects();
			using (CMeasTask task = new CMeasTask())
			{
				task.Feed(new CGetProbeDataCmdRM2(), ProbeData);
				foreach (double e in new[] { 2.0, 4.0, 3.0, 1.0, 5.0, 2.5 })	// 5 samples a slot at 1 Hz over 10 min
					task.Feed(new CGetMeasurementCIBCmd(), Meas(e));
				// The first five values fill one slot: min 1, max 5, avg (2+4+3+1+5)/5 = 3. The
				// sixth value, 2.5, only starts the next slot, so a single record exists.
				CSubDatasetHST_RM2 sub = (CSubDatasetHST_RM2)Assert.Single(task.Dataset.SubDatasets);
				Assert.Equal(new[] { 1f, 3f, 5f }, new[] { sub.RssE_Min, sub.RssE_Avg, sub.RssE_Max });
				// 5 / 377 ≈ 0.013263, compared to six decimals.
				Assert.Equal(5 / 377f, sub.RssH_Max, 6);
			}
		}

		[Fact]
		public void AutoZeroFiresOnceTheIntervalIsPassedEvenIfNoSampleEndsOnIt()
		{
			// A global setting, restored in the finally block so later tests run with it back at
			// 0.
			CApplicationSettings.LiveMeasAutoZeroInterval = 1;
			try
			{
				CMeasFlow flow = Flow(3, 40);	// 333 ms a sample, one sample a slot
				flow.ZeroingIni(false);
				int nZeroCmds = 0;
				// Counted only after ZeroingIni, so only zero commands raised while sampling are
				// seen.
				flow.MeasFlowCmdZeroing += e => nZeroCmds++;
				for (int i = 0; i < 4; i++)
					Sample(flow, 1);
				// Four samples at 3 Hz, none timed exactly on the interval, must still give
				// exactly one zero command.
				Assert.Equal(1, nZeroCmds);
			}
			finally
			{
				CApplicationSettings.LiveMeasAutoZeroInterval = 0;
			}
		}

		[Fact]
		public void AverageOverAFullWindowIsTheMeanOfItsSamples()
		{
			CMeasFlow flow = Flow(1, 120);	// 30 s average: three blocks of 10 samples
			flow.Set_ResultTyp(teNBM.NBM_LIVE_MEAS_AVG);
			for (int i = 0; i < 40; i++)
				Sample(flow, 1);
			CSubDatasetHST_RM2 sub = null;
			CMeasFlow.sDATA_HISTORY_HEADER_TEMP sHST;
			flow.GetSubDataSetHST_RM2(ref sub, out sHST);
			// Every sample has E = 1 and H = 1/377, so the expected value is 1 + 0.00265 ≈ 1.0027
			// to four decimals.
			Assert.Equal(1 + 1 / 377.0, sHST.rfRssRT, 4);
		}

		[Fact]
		public void HandlerMayChangeTheSetupWhileTheFlowRaisesItsEvent()
		{
			CMeasFlow flow = Flow(1, 120);
			// The handler changes the setup from inside the flow's own event.
			flow.MeasFlowNewHistoryData += e => flow.Set_ResultTyp(teNBM.NBM_LIVE_MEAS_MAX);
			// Run on a worker thread with a 5 s limit, so a deadlock fails the test instead of
			// blocking it.
			Assert.True(Task.Run(() => Sample(flow, 1)).Wait(5000));
		}

		[Fact]
		public void SampleRateAbove10HzSetsUpWithoutDividingByZero()
		{
			// Record.Exception returns null when the call throws nothing.
			Assert.Null(Record.Exception(() => Flow(20, 120)));
		}
	}
}
