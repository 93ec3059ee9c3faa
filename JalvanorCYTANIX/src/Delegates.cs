using System;

namespace Jalvanor.CYTANIX
{
	#region CSharedObjects events

	/// <summary>A communication sequence starts.</summary>
	public delegate void CommSequenceStartingDelegate(EventArgs e);
	/// <summary>A communication sequence has ended.</summary>
	public delegate void CommSequenceEndedDelegate(EventArgs e);
	/// <summary>The user standards were replaced.</summary>
	public delegate void UserStandardsChangedDelegate(EventArgs e);
	/// <summary>The main window's connect-time queries are done.</summary>
	public delegate void MainFormInitialCmdsFinishedDelegate(EventArgs e);
	/// <summary>The zip export was chosen.</summary>
	public delegate void ZipExportClickedDelegate(EventArgs e);
	/// <summary>The date format changed.</summary>
	public delegate void DateFormatChangedDelegate(EventArgs e);
	/// <summary>The time format changed.</summary>
	public delegate void TimeFormatChangedDelegate(EventArgs e);
	/// <summary>The GPS format changed.</summary>
	public delegate void GPSFormatChangedDelegate(EventArgs e);
	/// <summary>The GPS altitude unit changed.</summary>
	public delegate void GPSHeightChangedDelegate(EventArgs e);
	/// <summary>The chart pens changed.</summary>
	public delegate void PenSettingsChangedDelegate(EventArgs e);
	/// <summary>The dataset archive became busy (true) or free (false).</summary>
	public delegate void DatasetArchiveInUseDelegate(bool InUse);
	/// <summary>New status line text.</summary>
	public delegate void StatusLineMessageDelegate(string Message);
	/// <summary>The status line progress bar switches to (true) or from (false) marquee style.</summary>
	public delegate void StatusLineProgressMarqueeModeDelegate(bool MarqueeMode);

	#endregion

	#region Host toolbar delegates

	/// <summary>Enables or disables a host toolbar button.</summary>
	public delegate void EnableControlDelegate(bool Enable);
	/// <summary>Tells whether a host toolbar button is enabled.</summary>
	public delegate bool IsControlEnabledDelegate();

	#endregion

	#region CMeasFlow events

	/// <summary>A timer record is ready.</summary>
	public delegate void MeasFlowNewTimerDataDelegate(EventArgs e);
	/// <summary>A history slot is ready.</summary>
	public delegate void MeasFlowNewHistoryDataDelegate(EventArgs e);
	/// <summary>A new live value.</summary>
	public delegate void MeasFlowNewActDataDelegate(float rfRssAct);
	/// <summary>The owner should send a zero command.</summary>
	public delegate void MeasFlowCmdZeroingDelegate(EventArgs e);

	#endregion
}
