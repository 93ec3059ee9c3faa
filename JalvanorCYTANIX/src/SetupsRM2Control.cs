/*
 * Shows, edits, loads, saves and transfers one device setup through a column of labels and
 * comboboxes: two alarm thresholds, alarm mode, logging interval, sensor integration time and a
 * factory-reset choice. Every path shares m_CurrentSetupRM2: combobox edits write into it, Open
 * and the device read chain replace or fill it, and Save and the device write chain read from it.
 * Device traffic is chained. Each response handler checks a state counter, stores or sends one
 * parameter, then enqueues the next command, so one call to ReadFromDevice or SendToDevice drives
 * a whole sequence. The constructor builds the lookup tables before any display. Owner must be set
 * before a setup is shown, because every display reports to it.
 */
using System.Diagnostics;

namespace Jalvanor.CYTANIX
{
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Jalvanor;
    using Jalvanor.Constants;
    using Jalvanor.Constants.NBM;
    using Jalvanor.DeviceCommunication;
    using Jalvanor.Setup.NBM;
    using Jalvanor.DeviceCommunication.NBM;

    /// <summary>
    /// Summary description for SetupsRM2Control.
    /// </summary>
    public class SetupsRM2Control : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// The one setup record that this control shows. Combobox edits, the device read chain and
        /// Open write into it, while Save and the device write chain read from it.
        /// </summary>
        private CSetupRM2 m_CurrentSetupRM2 = new CSetupRM2();
        /// <summary>
        /// Step counters for the two device chains. The read counter runs from 0 to 4 and must name
        /// the query whose reply arrives next. The write counter runs from 0 to 5, and its starting
        /// value depends on the device type.
        /// </summary>
        private int m_nGetSetupParaState, m_nSetSetupParaState;
        /// <summary>
        /// Tells the owner where the shown values came from. Open sets LOADED_SETUP, the end of a
        /// device read sets READ_OUT_SETUP, and ClearReadOutSetups drops only the latter to
        /// NO_SETUP.
        /// </summary>
        public TaskViewSetups.teSetupsDisplayState SetupsDisplayState;
        /// <summary>
        /// Firmware version stored with the setup by Save. It comes from Open's argument or, after
        /// a device read, from the connected device.
        /// </summary>
        private Version m_DisplayedSetupsFWVersion;

        private LabelWithBorders[] labelNames;
        private Combobox[] comboboxes;
        private string[] mastrAlarmMode;
        /// <summary>
        /// HandleGetSetupPara matches replies against these tokens, and HandleSetSetupPara sends
        /// them by index.
        /// </summary>
        private string[] cmdAlarmMode;
        private string[] mastrLoggingInterval;
        private string[] mastrRestoreFactorySettings;
        private string[] mastrSensorIntegrationTimeRespValues;
        private string[] mastrSensorIntegrationTime;
        private string[] mastrSpare;
        /// <summary>
        /// Threshold step tables built in InitRM2Strings. FillComboboxes slices them to keep the
        /// low list below the high value and the high list above the low value.
        /// </summary>
        private int[] mintAlarm1Thrs;
        private int[] mintAlarm2Thrs;
        private int[] mintAlarmMode;        
        private int[] mintLoggingInterval;
        private int[] mintSensorIntegrationTime;
        private int[] mintRestoreFactorySettings;
        /// <summary>
        /// Each member cast to int indexes labelNames and comboboxes. HandleSetSetupPara reads a
        /// box's Enabled flag through this index to decide whether to write that parameter.
        /// </summary>
        private enum EComboBoxIndex
        {
            Alarm1Thrs,
            Alarm2Thrs,
            AlarmMode,
            LoggingInterval,
            SensorIntegrationTime,
            RestoreFactorySettings,
            Spare,            
        };
        /// <summary>
        /// Set once, after the first full FillComboboxes run. Nothing in this class clears it
        /// again, so the fixed lists are bound a single time per control.
        /// </summary>
        private bool m_fComboboxesFilled = false;
        /// <summary>Set when the device took a factory reset; the read-back chain then confirms it.</summary>
        private bool m_fRestoreDefaultsSent = false;
        /// <summary>
        /// Notified by DisplaySetupNardalert after every display. It is called without a null
        /// check, so it must be assigned before Open or a device read completes.
        /// </summary>
        public TaskViewSetups Owner;
        private System.ComponentModel.IContainer components;
        private Panel panelRight;
        private Panel panelLeft;
        private LabelWithBorders labelDeviceSetupAlarm1Thresh;
        private LabelWithBorders labelDeviceSetupAlarm2Thresh;
        private LabelWithBorders labelDeviceSetupAlarmMode;
        private LabelWithBorders labelDeviceSetupLoggingInterval;
        private LabelWithBorders labelDeviceSetupFactoryDefaults;
        private LabelWithBorders labelDeviceSetupSpare;
        private Combobox comboboxAlarm2Thresh;
        private Combobox comboboxAlarmMode;
        private Combobox comboboxAlarm1Thresh;
        private Combobox comboboxLoggingInterval;
        private Combobox comboboxSpare;
        private Combobox comboboxFactoryDefaults;
        private LabelWithBorders labelDeviceSetupSensorIntegrationTime;
        private Combobox comboboxSensorIntTime;
        

        #region Initialization

        /// <summary>
        /// InitializeComponent must run first, because the label and combobox arrays below refer to
        /// the controls it creates. The comboboxes are not filled here. FillComboboxes runs only
        /// when a setup is first displayed.
        /// </summary>
        public SetupsRM2Control()
        {
            // This call is required by the Windows.Forms Designer.
            this.InitializeComponent();

            // This order must follow EComboBoxIndex, because both arrays are indexed by that enum.
            this.labelNames = new LabelWithBorders[]{
                this.labelDeviceSetupAlarm1Thresh, this.labelDeviceSetupAlarm2Thresh,
                this.labelDeviceSetupAlarmMode, this.labelDeviceSetupLoggingInterval,
                this.labelDeviceSetupSensorIntegrationTime,
                this.labelDeviceSetupFactoryDefaults, this.labelDeviceSetupSpare
            };
            this.comboboxes = new Combobox[]{
                this.comboboxAlarm1Thresh, this.comboboxAlarm2Thresh, 
                this.comboboxAlarmMode, this.comboboxLoggingInterval, this.comboboxSensorIntTime, 
                this.comboboxFactoryDefaults, this.comboboxSpare
            };

            // These settings override the designer values for every label. For example, the
            // designer's AutoSize = true becomes false, so the fixed 23-pixel height holds and
            // each label lines up with its combobox row.
            for (int i = 0; i < this.labelNames.Length; i++)
            {
                this.labelNames[i].AutoSize = false;
                this.labelNames[i].BackColor = Color.White;
                this.labelNames[i].BorderBottom = true;
                this.labelNames[i].BorderBottomLineColor = Color.Gray;
                this.labelNames[i].BorderRight = true;
                this.labelNames[i].BorderRightLineColor = Color.Gray;
                this.labelNames[i].Margin = new Padding(0);
                this.labelNames[i].Padding = new Padding(10, 4, 0, 0);
                this.labelNames[i].Height = 23;
            }

            // All comboboxes share one change handler, which tells them apart by sender.
            for (int i = 0; i < this.comboboxes.Length; i++)
            {
                this.comboboxes[i].BackColor = Color.White;
                this.comboboxes[i].BorderBottom = true;
                this.comboboxes[i].BorderBottomLineColor = Color.Gray;
                this.comboboxes[i].Padding = new Padding(0, 0, 0, 1);
                this.comboboxes[i].Height = 23;
                this.comboboxes[i].SelectedComboboxItemChanged += new SelectedComboboxItemChangedDelegate(this.combobox_SelectedComboboxItemChanged);
            }

            //RM2 doesn't have Spare available
            this.labelNames[(int)EComboBoxIndex.Spare].Visible = false;
            // The Spare entries stay in both arrays so that the enum indices keep lining up, but
            // neither control is shown.
            this.comboboxes[(int)EComboBoxIndex.Spare].Visible = false;
            // The tables must exist before FillComboboxes or the read and write chains index into
            // them.
            this.InitRM2Strings();
        }

        /// <summary>
        /// Only RM2 and NBM5G get editable fields. RM2 keeps both thresholds read-only. Every other
        /// device type has all fields disabled. These Enabled flags also decide which parameters
        /// HandleSetSetupPara writes.
        /// </summary>
        private void EnableComboBoxItems_DependingOnDeviceType()
        {
            // The default branch also covers EHP50C and EHP200A. This runs on each device read
            // response, so the flags follow the device connected at read time.
            switch (CSharedObjects.ConnectedDeviceType)
            {

                case EnumDeviceTypes.EHP50C:
                case EnumDeviceTypes.EHP200A:
                default:
                    this.comboboxes[(int)EComboBoxIndex.Alarm1Thrs].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.Alarm2Thrs].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.AlarmMode].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.LoggingInterval].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.SensorIntegrationTime].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.RestoreFactorySettings].Enabled = false;                					        
                    break;
                case EnumDeviceTypes.RM2:
                    this.comboboxes[(int)EComboBoxIndex.Alarm1Thrs].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.Alarm2Thrs].Enabled = false;
                    this.comboboxes[(int)EComboBoxIndex.AlarmMode].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.LoggingInterval].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.SensorIntegrationTime].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.RestoreFactorySettings].Enabled = true; 
                    break;
                case EnumDeviceTypes.NBM5G:
                    this.comboboxes[(int)EComboBoxIndex.Alarm1Thrs].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.Alarm2Thrs].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.AlarmMode].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.LoggingInterval].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.SensorIntegrationTime].Enabled = true;
                    this.comboboxes[(int)EComboBoxIndex.RestoreFactorySettings].Enabled = true; 
                    break;
            }
        }
        /// <summary>
        /// Builds parallel value and display tables. FillComboboxes walks each display array and
        /// reads the value array at the same index, so each pair must have equal length.
        /// </summary>
        private void InitRM2Strings()
        {
            // This table holds threshold step values 1 to 62, and index i holds value i + 1.
            this.mintAlarm1Thrs = new int[62];
            for (int i = 0; i < this.mintAlarm1Thrs.Length; ++i)
            {
                this.mintAlarm1Thrs[i] = i + 1;
            }

            // Built the same way as the low-threshold table. FillComboboxes indexes it directly by
            // the current low threshold.
            this.mintAlarm2Thrs = new int[62];
            for (int i = 0; i < this.mintAlarm2Thrs.Length; ++i)
            {
                this.mintAlarm2Thrs[i] = i + 1;

            }

            //multilingual
            this.mastrAlarmMode = new string[]{CDictionary.GetDictionaryEntry(teNBM.AlarmMode_NONE.ToString()),
                                               CDictionary.GetDictionaryEntry(teNBM.AlarmMode_AUDIO.ToString()),
                                               CDictionary.GetDictionaryEntry(teNBM.AlarmMode_VIBE.ToString()),
                                               CDictionary.GetDictionaryEntry(teNBM.AlarmMode_BOTH.ToString())};
            // These keywords are the device's alarm mode tokens, kept at the same indices as
            // mintAlarmMode and mastrAlarmMode.
            this.cmdAlarmMode = new string[]{"NONE",
                                               "AUDIO",
                                               "VIBE",
                                               "BOTH"};
            // Each mode value equals its index. This lets HandleSetSetupPara use a stored
            // AlarmMode directly as an index into cmdAlarmMode.
            this.mintAlarmMode = new int[]{0, 1, 2, 3};

            this.mastrLoggingInterval = new string[]{
                "off", "1 second","5 seconds", "10 seconds", "30 seconds", "1 minute", "6 minutes"
								       };

            // These values are in seconds and pair by index with mastrLoggingInterval, so for
            // example "6 minutes" is 360.
            this.mintLoggingInterval = new int[]{0, 1, 5, 10, 30, 60, 360};



            // These are the device's reply and command tokens, in index order that matches
            // mintSensorIntegrationTime.
            this.mastrSensorIntegrationTimeRespValues = new string[] { "NORMAL", "PULSE" };
            this.mastrSensorIntegrationTime = new string[] { "1 s (Normal)", "30 ms (Pulse)" };
            // Value 0 is shown as "1 s (Normal)" and value 1 as "30 ms (Pulse)". The same numbers
            // index mastrSensorIntegrationTimeRespValues when the setting is written.
            this.mintSensorIntegrationTime = new int[] { 0, 1 };           

            this.mastrRestoreFactorySettings = new string[]{"NO","YES"};
            // SendToDevice compares the selected value with ERestoreDefaults.EMNO. The value
            // listed for "NO" must equal that enum value, or every send is treated as a factory
            // reset.
            this.mintRestoreFactorySettings = new int[]{0,1};


            // A single placeholder entry. FillComboboxes uses its index 0 as the value.
            this.mastrSpare = new string[]{"TBD"};            
        }

        /// <summary>
        /// Each label's text is looked up under the label's control Name, so renaming a label
        /// changes the dictionary key it reads.
        /// </summary>
        private void AssignMultilingualTexts()
        {
            this.labelDeviceSetupAlarm1Thresh.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAlarm1Thresh.Name);
            this.labelDeviceSetupAlarm2Thresh.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAlarm2Thresh.Name);
            this.labelDeviceSetupAlarmMode.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAlarmMode.Name);
            this.labelDeviceSetupLoggingInterval.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupLoggingInterval.Name);
            this.labelDeviceSetupSensorIntegrationTime.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupSensorIntegrationTime.Name);
            this.labelDeviceSetupFactoryDefaults.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupFactoryDefaults.Name);            
            this.labelDeviceSetupSpare.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupSpare.Name);
        }

        /// <summary>
        /// Rebuilds both threshold lists from the current thresholds, then binds the fixed lists on
        /// the first call only.
        /// </summary>
        private void FillComboboxes()
        {
            //Alarm1Thrs
            CValueDisplayPair[] cvpList;
            // The first list has AlarmThrH - 1 entries, so low-threshold choices stop one step
            // below the current high threshold. Entry i carries value i + 1 and shows (i + 1) * 5
            // + 5 percent, so value 1 shows "10% STD" and value 12 shows "65% STD". With AlarmThrH
            // = 12 the list holds values 1 to 11. AlarmThrH must stay between 1 and 63, or the
            // array size goes negative or the loop reads past the 62-entry table.
            cvpList = new CValueDisplayPair[m_CurrentSetupRM2.AlarmThrH - 1];

            for (int i = 0; i < cvpList.Length; i++)            
            {
                string sDisplay = ((this.mintAlarm1Thrs[i]) * 5 + 5).ToString() + "% STD";
                cvpList[i] = new CValueDisplayPair(this.mintAlarm1Thrs[i], sDisplay);
            }

            // Clearing DataSource first forces the combobox to rebind even when a list of the same
            // shape is assigned.
            comboboxAlarm1Thresh.DataSource = null;
            comboboxAlarm1Thresh.DataSource = cvpList;
            // The low list holds values 1 to AlarmThrH - 1. A stored AlarmThrL that is not below
            // AlarmThrH therefore has no matching item.
            comboboxAlarm1Thresh.SelectedValue = m_CurrentSetupRM2.AlarmThrL;

            // The high-threshold list starts one step above the current low threshold. Table index
            // AlarmThrL holds value AlarmThrL + 1, so with AlarmThrL = 11 the list runs from value
            // 12 to 62, which is 51 entries. This keeps the high threshold strictly above the low
            // one.
            cvpList = new CValueDisplayPair[mintAlarm2Thrs.Length - m_CurrentSetupRM2.AlarmThrL];
            for (int i = 0; i < cvpList.Length; i++)
            {
                string sDisplay = ((this.mintAlarm2Thrs[m_CurrentSetupRM2.AlarmThrL + i]) * 5 + 5).ToString() + "% STD";

                cvpList[i] = new CValueDisplayPair(this.mintAlarm2Thrs[m_CurrentSetupRM2.AlarmThrL + i], sDisplay);
            }

            comboboxAlarm2Thresh.DataSource = null;
            comboboxAlarm2Thresh.DataSource = cvpList;
            // The high list starts at AlarmThrL + 1, so AlarmThrH must be above the low value to
            // find a match.
            comboboxAlarm2Thresh.SelectedValue = m_CurrentSetupRM2.AlarmThrH;            

            // The threshold lists are rebuilt on every call because each depends on the other's
            // current value. The fixed lists below are bound only once, so later calls leave the
            // user's selections in those boxes untouched.
            if (this.m_fComboboxesFilled)
                return;

            //AlarmMode
            cvpList = new CValueDisplayPair[this.mastrAlarmMode.Length];
            for (int i = 0; i < this.mastrAlarmMode.Length; i++)
            {
                cvpList[i] = new CValueDisplayPair(this.mintAlarmMode[i], this.mastrAlarmMode[i]);
            }
            // No selection is set on the fixed lists here. DisplaySetupNardalert sets all of them
            // right after this call.
            this.comboboxAlarmMode.DataSource = cvpList;

            //LoggingInterval
            cvpList = new CValueDisplayPair[this.mastrLoggingInterval.Length];
            for (int i = 0; i < this.mastrLoggingInterval.Length; i++)
            {
                cvpList[i] = new CValueDisplayPair(this.mintLoggingInterval[i], this.mastrLoggingInterval[i]);
            }
            this.comboboxLoggingInterval.DataSource = cvpList;
            
            //SensorIntegrationTime
            cvpList = new CValueDisplayPair[this.mastrSensorIntegrationTime.Length];
            for (int i = 0; i < this.mastrSensorIntegrationTime.Length; i++)
            {
                cvpList[i] = new CValueDisplayPair(this.mintSensorIntegrationTime[i], this.mastrSensorIntegrationTime[i]);
            }
            this.comboboxSensorIntTime.DataSource = cvpList;


            //RestoreFactorySettings
            cvpList = new CValueDisplayPair[this.mastrRestoreFactorySettings.Length];
            for (int i = 0; i < this.mastrRestoreFactorySettings.Length; i++)
            {
                cvpList[i] = new CValueDisplayPair(this.mintRestoreFactorySettings[i], this.mastrRestoreFactorySettings[i]);
            }
            this.comboboxFactoryDefaults.DataSource = cvpList;

            //Spare
            cvpList = new CValueDisplayPair[this.mastrSpare.Length];
            for (int i = 0; i < this.mastrSpare.Length; i++)
            {
                // Spare items take their array index as value, since there is no value table for
                // them.
                cvpList[i] = new CValueDisplayPair(i, this.mastrSpare[i]);
            }
            this.comboboxSpare.DataSource = cvpList;
                        

            // Set only after every fixed list is bound. A failure part-way would leave the flag
            // false, and the next call would bind the fixed lists again.
            this.m_fComboboxesFilled = true;
        }

        #endregion

        #region Read from/Send to device

        /// <summary>
        /// Starts the read chain. Only the first query is sent here. HandleGetSetupPara enqueues
        /// each following query from the previous response.
        /// </summary>
        public void ReadFromDevice()
        {
            this.m_nGetSetupParaState = 0;
            // Clearing this here is why HandleRestoreDefaults must set it after calling this
            // method and not before.
            this.m_fRestoreDefaultsSent = false;

            CGetAlarmThrLCmd Cmd = new CGetAlarmThrLCmd();
            Cmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleGetSetupPara);
            CSharedObjects.CommManager.EnqueueCmd(0, Cmd);
        }

        /// <summary>
        /// Starts the write chain or a factory reset, depending on the factory-defaults box.
        /// </summary>
        public void SendToDevice()
        {
            CSetAlarmThrLCmd Cmd;

            // With NO selected, the edited values are written. Otherwise a factory reset is sent,
            // and its handler reads the settings back from the device.
            if ((int)comboboxFactoryDefaults.SelectedValue == (int)EnumDevice.ERestoreDefaults.EMNO)
            {
                // Device types not listed here keep whatever write state the last run left.
                // Starting at 2 on RM2 means that the low-threshold response moves on to the alarm
                // mode, then the log rate, then the integration time, then success. Starting at 5
                // on EHP200A makes the low-threshold response report success at once.
                switch (CSharedObjects.ConnectedDeviceType)
                {
                    case EnumDeviceTypes.NBM5G:
                        this.m_nSetSetupParaState = 0;
                        break;
                    case EnumDeviceTypes.EHP200A:
                        this.m_nSetSetupParaState = 5;
                        break;
                    case EnumDeviceTypes.RM2:
                        this.m_nSetSetupParaState = 2;
                        break;
                }

                // The first write is always the low threshold, whatever start state was chosen
                // above. Its response then drives HandleSetSetupPara from that state onward.
                Cmd = new CSetAlarmThrLCmd();
                // On NBM5G the response to this write enters state 0, which writes the low
                // threshold again if its box is enabled.
                Cmd.AlarmThrL = this.m_CurrentSetupRM2.AlarmThrL;
                Cmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetSetupPara);
                CSharedObjects.CommManager.EnqueueCmd(0, Cmd);
            }
            else
            {
                CRestoreDefaultsCmd CommandRestoreDefaults = new CRestoreDefaultsCmd();
                CommandRestoreDefaults.ResponseHandler = new ResponseHandlerDelegate(this.HandleRestoreDefaults);
                // HandleRestoreDefaults handles the reply and then re-reads the device.
                CSharedObjects.CommManager.EnqueueCmd(0, CommandRestoreDefaults);
            }
        }

        /// <summary>
        /// Always saves exactly one setup, the one currently shown, together with the firmware
        /// version it was read or loaded with.
        /// </summary>
        public void Save(string FileName)
        {
            // The "RM2_" marker is inserted into the file name so that RM2 setup files are kept
            // apart from those of other products.
            CSetupSet.SaveSetups(CSetupSet.InsertProductNameInPath(FileName,"RM2_"),
                new CSetupRM2[] { this.m_CurrentSetupRM2 }, false, this.m_DisplayedSetupsFWVersion);
        }

        /// <summary>
        /// Loads a setup taken from a file. Setups must not be null, because its Length is read.
        /// Only the first element is used.
        /// </summary>
        public void Open(CSetupRM2[] Setups, Version FWVersion)
        {
            this.m_DisplayedSetupsFWVersion = FWVersion;
            this.SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.LOADED_SETUP;

            // An empty array keeps the setup that is currently shown, but the version and state
            // are still updated.
            if (Setups.Length != 0)
            {                
                m_CurrentSetupRM2 = Setups[0];
            }
            
            // Redraws from m_CurrentSetupRM2 even when the array was empty, so the old values are
            // shown again under the new version and state.
            this.DisplaySetupNardalert();
        }

        /// <summary>
        /// Only values marked as read from the device lose their status here. The comboboxes and
        /// m_CurrentSetupRM2 keep their contents.
        /// </summary>
        public void ClearReadOutSetups()
        {
            if (this.SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP)
                this.SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.NO_SETUP;
        }

        #endregion

        #region show setup on form
        /// <summary>
        /// Pushes every field of m_CurrentSetupRM2 into its combobox, then tells the owner.
        /// </summary>
        private void DisplaySetupNardalert()
        {
            this.FillComboboxes();

            // FillComboboxes already selected both thresholds. Setting them again here keeps them
            // in step after the rebuild.
            comboboxAlarm1Thresh.SelectedValue = m_CurrentSetupRM2.AlarmThrL;
            comboboxAlarm2Thresh.SelectedValue = m_CurrentSetupRM2.AlarmThrH;
            comboboxAlarmMode.SelectedValue = m_CurrentSetupRM2.AlarmMode;
            comboboxLoggingInterval.SelectedValue = m_CurrentSetupRM2.LogRate;
            comboboxSensorIntTime.SelectedValue = m_CurrentSetupRM2.SensorIntegrationTime;            
            // The factory-defaults selector always returns to NO after a display, so a reset is
            // never resent by accident.
            comboboxFactoryDefaults.SelectedValue = (int)EnumDevice.ERestoreDefaults.EMNO;

            // Called last, so the owner sees the control with all new values in place.
            this.Owner.DisplayingSetup(this);
        }
        #endregion

        #region Read/Write via device connection

        /// <summary>
        /// Response handler for every query in the read chain. Each call stores one parameter and,
        /// for states 0 to 3, enqueues the next query.
        /// </summary>
        private void HandleGetSetupPara(CResponse Resp)
        {
            CIntegerResp CmdResp;
            CStringResp CmdRespString;            
            CEnumIntResp CmdRespInt;            
            CCommand CNextCmd = null;

            this.EnableComboBoxItems_DependingOnDeviceType();
            // The integration time is reset on every response. State 4 sets it again only for
            // "NORMAL" or "PULSE", so any other reply leaves it at 0.
            this.m_CurrentSetupRM2.SensorIntegrationTime = 0;

            // Read sequence: each response advances the state by one and enqueues the next query.
            // The order is low threshold, high threshold, alarm mode, log rate, then integration
            // time. State 4 ends the chain and shows the result. m_nGetSetupParaState must match
            // the command whose response is arriving, or the cast to the response type fails.
            switch (m_nGetSetupParaState)
            {
                case 0:
                    CmdResp = (CIntegerResp)Resp;
                    // The raw step value is stored, for example 11. FillComboboxes turns it into a
                    // percentage only for display.
                    this.m_CurrentSetupRM2.AlarmThrL = CmdResp.nParam01;
                    CNextCmd = new CGetAlarmThrHCmd();
                    break;

                case 1:
                    CmdResp = (CIntegerResp)Resp;
                    this.m_CurrentSetupRM2.AlarmThrH = CmdResp.nParam01;
                    CNextCmd = new CGetAlarmModeCmd();
                    break;

                case 2:
                    CmdRespString = (CStringResp)Resp;                                        
                    // "BOTH" is checked before the others and the match uses Contains, so the
                    // order of these tests decides which mode wins when a reply holds more than
                    // one keyword.
                    if (CmdRespString.StringParam01.Contains(this.cmdAlarmMode[3]))
                    {                        
                        // Mode values are the indices of cmdAlarmMode, so "BOTH" at index 3 stores
                        // 3.
                        this.m_CurrentSetupRM2.AlarmMode = 3;
                    }
                    else if (CmdRespString.StringParam01.Contains(this.cmdAlarmMode[0]))
					{
						
						this.m_CurrentSetupRM2.AlarmMode = 0;
					 }
                    else if(CmdRespString.StringParam01.Contains(this.cmdAlarmMode[1]))
                    {                    
                        this.m_CurrentSetupRM2.AlarmMode = 1;
                    }
                    else if(CmdRespString.StringParam01.Contains(this.cmdAlarmMode[2]))
                    {                                        
                        this.m_CurrentSetupRM2.AlarmMode = 2;
                    }
                    else
                    {
                        // A value of -1 marks an unrecognised mode, and it matches no item in the
                        // alarm mode list.
                        this.m_CurrentSetupRM2.AlarmMode = -1;
                    }
                    CNextCmd = new CGetLogRateCmd();
                    ((CGetLogRateCmd)CNextCmd).EnumIntMode = true;
                    break;

                case 3:
                    CmdRespInt = (CEnumIntResp)Resp;
                    // Stored as the device gives it. It is shown only if it equals one of the
                    // second counts in mintLoggingInterval, such as 60 for "1 minute".
                    this.m_CurrentSetupRM2.LogRate = CmdRespInt.Param01;
                    CNextCmd = new CGet_SENSOR_INTEGRATION_TIME_RM2();
                    break;

                case 4:
                    // Unlike the alarm mode, this reply must equal a token exactly, so "NORMAL"
                    // matches but "NORMAL " with a trailing space does not.
                    string ParamFromDevice = ((CStringResp)Resp).StringParam01;
                    if (this.mastrSensorIntegrationTimeRespValues[0] == ParamFromDevice)
                    {
                        this.m_CurrentSetupRM2.SensorIntegrationTime = 0;
                    }
                    else if (this.mastrSensorIntegrationTimeRespValues[1] == ParamFromDevice)
                    {
                        this.m_CurrentSetupRM2.SensorIntegrationTime = 1;
                    }
                    else
                    {
                      // After this dialog the read still finishes, and the integration time shows
                      // 0 (Normal) because of the reset at the top of the method.
                      OKBox.ShowDialog(CDictionary.GetDictionaryEntry("Unexpected SensorIntegrationTime Setup value"),
                                    CDictionary.GetDictionaryEntry("MainFormTitle"),OKBox.teIcon.Info);
                    }

                    // Save later writes this version with the setup that was just read.
                    this.m_DisplayedSetupsFWVersion = CSharedObjects.ConnectedDeviceFWVersion;
                    // This marks the shown values as read from the device, so ClearReadOutSetups
                    // can later drop them. Values loaded from a file are not dropped that way.
                    this.SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP;
                    this.DisplaySetupNardalert();
                    break;
            }

            // The chain stops silently if the connection drops between steps. The state is
            // advanced only when the next command is really enqueued.
            if (CNextCmd != null)
            {
                // If the connection is gone, nothing is queued and the counter stays put. A later
                // ReadFromDevice starts again from state 0.
                if (CSharedObjects.CommManager.IsConnected)
                {
                    this.m_nGetSetupParaState++;
                    CNextCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleGetSetupPara);
                    CSharedObjects.CommManager.EnqueueCmd(0, CNextCmd);
                }
            }
            else if (this.m_fRestoreDefaultsSent)
            {
                // This branch runs only once the chain has no next command, that is after state 4,
                // so the confirmation comes after the reset values are shown.
                this.m_fRestoreDefaultsSent = false;
                comboboxFactoryDefaults.SelectedValue = (int)EnumDevice.ERestoreDefaults.EMNO;
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsSentText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Info);
            }
        }

        /// <summary>
        /// Response handler for every write in the chain. Each call sends one parameter, skips a
        /// disabled one, or reports success at state 5.
        /// </summary>
        private void HandleSetSetupPara(CResponse Resp)
        {
            CErrorCodeResp CmdRespErr = (CErrorCodeResp)Resp;
            // Only a parsed response with an error code stops the chain. A response that failed to
            // parse is treated like success, and the next parameter is sent.
            if (CmdRespErr.SuccessfullyParsed && CmdRespErr.ErrorCode != (int)EnumDevice.EErrors.EM_NO_ERROR)
            {
                // Writes the device error code and the write state. The state has already moved
                // one past the failed step. For example, a rejected alarm mode, sent from state 2,
                // is logged with 3.
                Trace.WriteLine("0" + "150" + "\t" + CmdRespErr.ErrorCode + " "
                + this.m_nSetSetupParaState);
                Trace.Flush();
                // A rejected parameter ends the chain, and the user is told instead of the success box.
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsNotSentText").Replace("$01$", CmdRespErr.ErrorCode.ToString()),
                        CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                return;
            }       

            CCommand CNextCmd = null;

            // Write sequence: states 0 to 4 each send one parameter, and state 5 reports
            // completion. The starting state is picked by device type in SendToDevice. A disabled
            // combobox skips its parameter by advancing the state without sending anything.
            switch (m_nSetSetupParaState)
            {
                case 0:
                    if (this.comboboxes[(int)EComboBoxIndex.Alarm1Thrs].Enabled)
                    {
                        CNextCmd = new CSetAlarmThrLCmd();
                        ((CSetAlarmThrLCmd)CNextCmd).AlarmThrL = this.m_CurrentSetupRM2.AlarmThrL;
                    }
                    else
                    {
                        // No command is built, so the tail of this method calls the handler again
                        // for the next state.
                        this.m_nSetSetupParaState++;
                    }
                    break;

                case 1:
                    if (this.comboboxes[(int)EComboBoxIndex.Alarm2Thrs].Enabled)
                    {
                        CNextCmd = new CSetAlarmThrHCmd();
                        ((CSetAlarmThrHCmd)CNextCmd).AlarmThrH = this.m_CurrentSetupRM2.AlarmThrH;
                    }
                    else
                    {
                        this.m_nSetSetupParaState++;
                    }
                    break;

                case 2:
					// An unrecognised mode (-1) has no device keyword, so the device keeps its own.
					if (this.comboboxes[(int)EComboBoxIndex.AlarmMode].Enabled && this.m_CurrentSetupRM2.AlarmMode >= 0)
                    {
                        CNextCmd = new CSetAlarmModeCmd();
                        ((CSetAlarmModeCmd)CNextCmd).AlarmMode = this.cmdAlarmMode[this.m_CurrentSetupRM2.AlarmMode];
                    }
                    else
                    {
                        this.m_nSetSetupParaState++;
                    }
                    break;

                case 3:
                    if (this.comboboxes[(int)EComboBoxIndex.LoggingInterval].Enabled)
                    {
                        CNextCmd = new CSetLogRateCmd();
                        ((CSetLogRateCmd)CNextCmd).LogRate = this.m_CurrentSetupRM2.LogRate;
                    }
                    else
                    {
                        this.m_nSetSetupParaState++;
                    }
                    break;

                case 4:
                    if (this.comboboxes[(int)EComboBoxIndex.SensorIntegrationTime].Enabled)
                    {
                        CNextCmd = new CSet_SENSOR_INTEGRATION_TIME_RM2();

                        // Only 0 and 1 map to a device keyword. For any other value the command
                        // goes out with its integration time field unset.
                        if ((this.m_CurrentSetupRM2.SensorIntegrationTime == 0) || (this.m_CurrentSetupRM2.SensorIntegrationTime == 1))
                        {    //0,1
                            ((CSet_SENSOR_INTEGRATION_TIME_RM2)CNextCmd).SENSOR_INTEGRATION_TIME = this.mastrSensorIntegrationTimeRespValues[this.m_CurrentSetupRM2.SensorIntegrationTime];                            
                        }
                        else
                        {
                            // After this dialog the command is still enqueued, because CNextCmd is
                            // already set.
                            OKBox.ShowDialog(CDictionary.GetDictionaryEntry("Unexpected SensorIntegrationTime Setup value"),
                                      CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Info);
                        }
                    }
                    else
                    {
                        this.m_nSetSetupParaState++;
                    }
                    break;

                case 5:
                    // The state stays at 5, so no further command follows and the chain ends here.
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsSentText"),
                            CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Info);
                    return;
            }

            // When a step is skipped, no command is enqueued, so no further response arrives to
            // drive the next state. The handler therefore runs the next state at once.
            if (CNextCmd != null && CSharedObjects.CommManager.IsConnected)
            {
                // Advanced only when a command really goes out. When the connection is gone the
                // chain ends without a message.
                this.m_nSetSetupParaState++;
                CNextCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetSetupPara);
                CSharedObjects.CommManager.EnqueueCmd(0, CNextCmd);
            }
            else if (CNextCmd == null)
            {
                // The same response is passed back in. It already passed the error check, so the
                // recursion only walks the skipped states. It goes at most five levels deep before
                // state 5 returns.
                this.HandleSetSetupPara(Resp);
            }
        }

        /// <summary>
        /// Handles the reply to the factory reset and starts a read-back of the values now in
        /// force.
        /// </summary>
        private void HandleRestoreDefaults(CResponse Resp)
        {
            CErrorCodeResp CmdRespErr = (CErrorCodeResp)Resp;
            // Same rule as in HandleSetSetupPara: an unparsed response counts as success and leads
            // on to the read-back.
            if (CmdRespErr.SuccessfullyParsed && CmdRespErr.ErrorCode != (int)EnumDevice.EErrors.EM_NO_ERROR)
            {
                // The logged write state is not touched by a reset, so it shows the value left by
                // the last write run.
                Trace.WriteLine("0" + "150" + "\t" + CmdRespErr.ErrorCode + " "
                   + this.m_nSetSetupParaState);
                Trace.Flush();
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsNotSentText").Replace("$01$", CmdRespErr.ErrorCode.ToString()),
                        CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                return;
            }
            // The device is read again after a reset so that the form shows the values now in
            // force, and the end of that read confirms the reset.
            this.ReadFromDevice();
            // ReadFromDevice clears this flag, so it must be set after that call, or the final
            // confirmation dialog would never show.
            this.m_fRestoreDefaultsSent = true;
        }
        #endregion
                
        #region Event Handlers Setups Page

        /// <summary>
        /// Sets the panel heights and label texts once, when the control first loads.
        /// </summary>
        private void SetupsNardalertControl_Load(object sender, System.EventArgs e)
        {
            // Both panels are sized to end 5 pixels below the last label.
            int Height = this.labelNames[this.labelNames.Length - 1].Bottom + 5;
            this.panelLeft.Height = Height;
            this.panelRight.Height = Height;
            // Texts are assigned here, not in the constructor, so they come from the dictionary at
            // load time.
            this.AssignMultilingualTexts();
        }

        /// <summary>
        /// Copies the newly selected value from the sender's combobox into m_CurrentSetupRM2. Only
        /// threshold changes rebuild any list.
        /// </summary>
        private void combobox_SelectedComboboxItemChanged(object sender, EventArgs e)
        {
            if (sender == this.comboboxAlarm1Thresh)
            {
                // Changing either threshold rebuilds both lists so that each stays bounded by the
                // other's new value.
                m_CurrentSetupRM2.AlarmThrL = (int)comboboxAlarm1Thresh.SelectedValue;
                FillComboboxes();
            }
            else if (sender == this.comboboxAlarm2Thresh)
            {
                m_CurrentSetupRM2.AlarmThrH = (int)comboboxAlarm2Thresh.SelectedValue;
                FillComboboxes();
            }
            else if (sender == this.comboboxAlarmMode)
            {
                // The stored value is the list value 0 to 3, which HandleSetSetupPara later uses
                // as an index into cmdAlarmMode.
                m_CurrentSetupRM2.AlarmMode = (int)comboboxAlarmMode.SelectedValue;
            }
            else if (sender == this.comboboxLoggingInterval)
            {
                m_CurrentSetupRM2.LogRate = (int)comboboxLoggingInterval.SelectedValue;
            }
            else if (sender == this.comboboxSensorIntTime)
            {
                m_CurrentSetupRM2.SensorIntegrationTime = (int)comboboxSensorIntTime.SelectedValue;
            }            
            else if (sender == this.comboboxFactoryDefaults)
            {
                // Kept in the setup record, but SendToDevice reads the factory-defaults combobox
                // directly to decide between a write and a reset.
                m_CurrentSetupRM2.RestoreDefaults = (int)comboboxFactoryDefaults.SelectedValue;
            }
            else if (sender == this.comboboxSpare)
            {
                // Spare has no field in the setup record, so its changes are ignored.
                ;
            }
        }
        #endregion

        private void comboboxAlarm2Thresh_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only on an explicit Dispose call, which follows the standard
            // WinForms dispose pattern.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelRight = new System.Windows.Forms.Panel();
            this.comboboxFactoryDefaults = new Jalvanor.CYTANIX.Combobox();
            this.comboboxSpare = new Jalvanor.CYTANIX.Combobox();
            this.comboboxSensorIntTime = new Jalvanor.CYTANIX.Combobox();
            this.comboboxLoggingInterval = new Jalvanor.CYTANIX.Combobox();
            this.comboboxAlarmMode = new Jalvanor.CYTANIX.Combobox();
            this.comboboxAlarm2Thresh = new Jalvanor.CYTANIX.Combobox();
            this.comboboxAlarm1Thresh = new Jalvanor.CYTANIX.Combobox();
            this.panelLeft = new System.Windows.Forms.Panel();
            this.labelDeviceSetupFactoryDefaults = new Jalvanor.CYTANIX.LabelWithBorders();
            this.labelDeviceSetupSpare = new Jalvanor.CYTANIX.LabelWithBorders();
            this.labelDeviceSetupSensorIntegrationTime = new Jalvanor.CYTANIX.LabelWithBorders();
            this.labelDeviceSetupLoggingInterval = new Jalvanor.CYTANIX.LabelWithBorders();
            this.labelDeviceSetupAlarmMode = new Jalvanor.CYTANIX.LabelWithBorders();
            this.labelDeviceSetupAlarm2Thresh = new Jalvanor.CYTANIX.LabelWithBorders();
            this.labelDeviceSetupAlarm1Thresh = new Jalvanor.CYTANIX.LabelWithBorders();
            this.panelRight.SuspendLayout();
            this.panelLeft.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelRight
            // 
            this.panelRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelRight.Controls.Add(this.comboboxFactoryDefaults);
            this.panelRight.Controls.Add(this.comboboxSpare);
            this.panelRight.Controls.Add(this.comboboxSensorIntTime);
            this.panelRight.Controls.Add(this.comboboxLoggingInterval);
            this.panelRight.Controls.Add(this.comboboxAlarmMode);
            this.panelRight.Controls.Add(this.comboboxAlarm2Thresh);
            this.panelRight.Controls.Add(this.comboboxAlarm1Thresh);
            this.panelRight.Location = new System.Drawing.Point(253, 0);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(517, 178);
            this.panelRight.TabIndex = 3;
            // 
            // comboboxFactoryDefaults
            // 
            this.comboboxFactoryDefaults.BorderBottom = false;
            this.comboboxFactoryDefaults.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxFactoryDefaults.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxFactoryDefaults.Location = new System.Drawing.Point(0, 96);
            this.comboboxFactoryDefaults.Name = "comboboxFactoryDefaults";
            this.comboboxFactoryDefaults.SelectedValue = null;
            this.comboboxFactoryDefaults.Size = new System.Drawing.Size(517, 16);
            this.comboboxFactoryDefaults.TabIndex = 8;
            // 
            // comboboxSpare
            // 
            this.comboboxSpare.BorderBottom = false;
            this.comboboxSpare.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxSpare.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxSpare.Location = new System.Drawing.Point(0, 80);
            this.comboboxSpare.Name = "comboboxSpare";
            this.comboboxSpare.SelectedValue = null;
            this.comboboxSpare.Size = new System.Drawing.Size(517, 16);
            this.comboboxSpare.TabIndex = 9;
            // 
            // comboboxSensorIntTime
            // 
            this.comboboxSensorIntTime.BorderBottom = false;
            this.comboboxSensorIntTime.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxSensorIntTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxSensorIntTime.Location = new System.Drawing.Point(0, 64);
            this.comboboxSensorIntTime.Name = "comboboxSensorIntTime";
            this.comboboxSensorIntTime.SelectedValue = null;
            this.comboboxSensorIntTime.Size = new System.Drawing.Size(517, 16);
            this.comboboxSensorIntTime.TabIndex = 7;
            // 
            // comboboxLoggingInterval
            // 
            this.comboboxLoggingInterval.BorderBottom = false;
            this.comboboxLoggingInterval.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxLoggingInterval.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxLoggingInterval.Location = new System.Drawing.Point(0, 48);
            this.comboboxLoggingInterval.Name = "comboboxLoggingInterval";
            this.comboboxLoggingInterval.SelectedValue = null;
            this.comboboxLoggingInterval.Size = new System.Drawing.Size(517, 16);
            this.comboboxLoggingInterval.TabIndex = 5;
            // 
            // comboboxAlarmMode
            // 
            this.comboboxAlarmMode.BorderBottom = false;
            this.comboboxAlarmMode.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAlarmMode.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAlarmMode.Location = new System.Drawing.Point(0, 32);
            this.comboboxAlarmMode.Name = "comboboxAlarmMode";
            this.comboboxAlarmMode.SelectedValue = null;
            this.comboboxAlarmMode.Size = new System.Drawing.Size(517, 16);
            this.comboboxAlarmMode.TabIndex = 3;
            // 
            // comboboxAlarm2Thresh
            // 
            this.comboboxAlarm2Thresh.BorderBottom = false;
            this.comboboxAlarm2Thresh.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAlarm2Thresh.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAlarm2Thresh.Location = new System.Drawing.Point(0, 16);
            this.comboboxAlarm2Thresh.Name = "comboboxAlarm2Thresh";
            this.comboboxAlarm2Thresh.SelectedValue = null;
            this.comboboxAlarm2Thresh.Size = new System.Drawing.Size(517, 16);
            this.comboboxAlarm2Thresh.TabIndex = 2;
            this.comboboxAlarm2Thresh.Load += new System.EventHandler(this.comboboxAlarm2Thresh_Load);
            // 
            // comboboxAlarm1Thresh
            // 
            this.comboboxAlarm1Thresh.BorderBottom = false;
            this.comboboxAlarm1Thresh.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAlarm1Thresh.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAlarm1Thresh.Location = new System.Drawing.Point(0, 0);
            this.comboboxAlarm1Thresh.Name = "comboboxAlarm1Thresh";
            this.comboboxAlarm1Thresh.SelectedValue = null;
            this.comboboxAlarm1Thresh.Size = new System.Drawing.Size(517, 16);
            this.comboboxAlarm1Thresh.TabIndex = 0;
            // 
            // panelLeft
            // 
            this.panelLeft.Controls.Add(this.labelDeviceSetupFactoryDefaults);
            this.panelLeft.Controls.Add(this.labelDeviceSetupSpare);
            this.panelLeft.Controls.Add(this.labelDeviceSetupSensorIntegrationTime);
            this.panelLeft.Controls.Add(this.labelDeviceSetupLoggingInterval);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmMode);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAlarm2Thresh);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAlarm1Thresh);
            this.panelLeft.Location = new System.Drawing.Point(0, 0);
            this.panelLeft.Name = "panelLeft";
            this.panelLeft.Size = new System.Drawing.Size(253, 178);
            this.panelLeft.TabIndex = 2;
            // 
            // labelDeviceSetupFactoryDefaults
            // 
            this.labelDeviceSetupFactoryDefaults.AutoSize = true;
            this.labelDeviceSetupFactoryDefaults.BorderBottom = false;
            this.labelDeviceSetupFactoryDefaults.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupFactoryDefaults.BorderRight = false;
            this.labelDeviceSetupFactoryDefaults.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupFactoryDefaults.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupFactoryDefaults.Location = new System.Drawing.Point(0, 78);
            this.labelDeviceSetupFactoryDefaults.Name = "labelDeviceSetupFactoryDefaults";
            this.labelDeviceSetupFactoryDefaults.Size = new System.Drawing.Size(165, 13);
            this.labelDeviceSetupFactoryDefaults.TabIndex = 8;
            this.labelDeviceSetupFactoryDefaults.Text = "labelDeviceSetupFactoryDefaults";
            // 
            // labelDeviceSetupSpare
            // 
            this.labelDeviceSetupSpare.AutoSize = true;
            this.labelDeviceSetupSpare.BorderBottom = false;
            this.labelDeviceSetupSpare.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupSpare.BorderRight = false;
            this.labelDeviceSetupSpare.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupSpare.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupSpare.Location = new System.Drawing.Point(0, 65);
            this.labelDeviceSetupSpare.Name = "labelDeviceSetupSpare";
            this.labelDeviceSetupSpare.Size = new System.Drawing.Size(119, 13);
            this.labelDeviceSetupSpare.TabIndex = 9;
            this.labelDeviceSetupSpare.Text = "labelDeviceSetupSpare";
            // 
            // labelDeviceSetupSensorIntegrationTime
            // 
            this.labelDeviceSetupSensorIntegrationTime.AutoSize = true;
            this.labelDeviceSetupSensorIntegrationTime.BorderBottom = false;
            this.labelDeviceSetupSensorIntegrationTime.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupSensorIntegrationTime.BorderRight = false;
            this.labelDeviceSetupSensorIntegrationTime.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupSensorIntegrationTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupSensorIntegrationTime.Location = new System.Drawing.Point(0, 52);
            this.labelDeviceSetupSensorIntegrationTime.Name = "labelDeviceSetupSensorIntegrationTime";
            this.labelDeviceSetupSensorIntegrationTime.Size = new System.Drawing.Size(197, 13);
            this.labelDeviceSetupSensorIntegrationTime.TabIndex = 7;
            this.labelDeviceSetupSensorIntegrationTime.Text = "labelDeviceSetupSensorIntegrationTime";
            // 
            // labelDeviceSetupLoggingInterval
            // 
            this.labelDeviceSetupLoggingInterval.AutoSize = true;
            this.labelDeviceSetupLoggingInterval.BorderBottom = false;
            this.labelDeviceSetupLoggingInterval.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupLoggingInterval.BorderRight = false;
            this.labelDeviceSetupLoggingInterval.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupLoggingInterval.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupLoggingInterval.Location = new System.Drawing.Point(0, 39);
            this.labelDeviceSetupLoggingInterval.Name = "labelDeviceSetupLoggingInterval";
            this.labelDeviceSetupLoggingInterval.Size = new System.Drawing.Size(164, 13);
            this.labelDeviceSetupLoggingInterval.TabIndex = 5;
            this.labelDeviceSetupLoggingInterval.Text = "labelDeviceSetupLoggingInterval";
            // 
            // labelDeviceSetupAlarmMode
            // 
            this.labelDeviceSetupAlarmMode.AutoSize = true;
            this.labelDeviceSetupAlarmMode.BorderBottom = false;
            this.labelDeviceSetupAlarmMode.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmMode.BorderRight = false;
            this.labelDeviceSetupAlarmMode.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmMode.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAlarmMode.Location = new System.Drawing.Point(0, 26);
            this.labelDeviceSetupAlarmMode.Name = "labelDeviceSetupAlarmMode";
            this.labelDeviceSetupAlarmMode.Size = new System.Drawing.Size(144, 13);
            this.labelDeviceSetupAlarmMode.TabIndex = 3;
            this.labelDeviceSetupAlarmMode.Text = "labelDeviceSetupAlarmMode";
            // 
            // labelDeviceSetupAlarm2Thresh
            // 
            this.labelDeviceSetupAlarm2Thresh.AutoSize = true;
            this.labelDeviceSetupAlarm2Thresh.BorderBottom = false;
            this.labelDeviceSetupAlarm2Thresh.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarm2Thresh.BorderRight = false;
            this.labelDeviceSetupAlarm2Thresh.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarm2Thresh.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAlarm2Thresh.Location = new System.Drawing.Point(0, 13);
            this.labelDeviceSetupAlarm2Thresh.Name = "labelDeviceSetupAlarm2Thresh";
            this.labelDeviceSetupAlarm2Thresh.Size = new System.Drawing.Size(156, 13);
            this.labelDeviceSetupAlarm2Thresh.TabIndex = 2;
            this.labelDeviceSetupAlarm2Thresh.Text = "labelDeviceSetupAlarm2Thresh";
            // 
            // labelDeviceSetupAlarm1Thresh
            // 
            this.labelDeviceSetupAlarm1Thresh.AutoSize = true;
            this.labelDeviceSetupAlarm1Thresh.BorderBottom = false;
            this.labelDeviceSetupAlarm1Thresh.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarm1Thresh.BorderRight = false;
            this.labelDeviceSetupAlarm1Thresh.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarm1Thresh.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAlarm1Thresh.Location = new System.Drawing.Point(0, 0);
            this.labelDeviceSetupAlarm1Thresh.Name = "labelDeviceSetupAlarm1Thresh";
            this.labelDeviceSetupAlarm1Thresh.Size = new System.Drawing.Size(156, 13);
            this.labelDeviceSetupAlarm1Thresh.TabIndex = 0;
            this.labelDeviceSetupAlarm1Thresh.Text = "labelDeviceSetupAlarm1Thresh";
            // 
            // SetupsRM2Control
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.panelRight);
            this.Controls.Add(this.panelLeft);
            this.ForeColor = System.Drawing.Color.Black;
            this.Name = "SetupsRM2Control";
            this.Size = new System.Drawing.Size(770, 223);
            this.Load += new System.EventHandler(this.SetupsNardalertControl_Load);
            this.panelRight.ResumeLayout(false);
            this.panelLeft.ResumeLayout(false);
            this.panelLeft.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
