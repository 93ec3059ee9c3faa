/*
 * Edits one measuring-device setup in a grid of label/combobox rows, and moves it between the
 * screen, the connected device and setup files. All paths share the single m_CurrentSetup520
 * object. Combobox changes write into it, ReadFromDevice fills it from the device, and
 * SendToDevice writes it back. Open replaces it from a file and Save writes it out. Device traffic
 * is a chain: one command is queued, and its reply handler parses the answer, picks the next
 * command by a step counter and queues it again, until the last step displays the setup or reports
 * success. Alarm-threshold comboboxes hold list positions rather than physical values.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Setup.NBM;


namespace Jalvanor.CYTANIX
{
    public partial class Setups520Control : UserControl
    {
        /// <summary>
        /// Step counter of the read chain; it selects how HandleGetSetupPara parses the next reply.
        /// It is reset to 0 by ReadFromDevice and takes the values 0 and 2 to 9, because step 0
        /// advances twice.
        /// </summary>
        private int m_nGetSetupParaState;
        /// <summary>
        /// Step counter of the write chain in HandleSetSetupPara, reset to 0 by SendToDevice; it
        /// takes the values 0 and 2 to 9, like the read counter.
        /// </summary>
        private int m_nSetSetupParaState;

        /// <summary>
        /// Open sets this to LOADED_SETUP and a completed device read sets it to READ_OUT_SETUP.
        /// ClearReadOutSetups drops it to NO_SETUP, but only from READ_OUT_SETUP.
        /// </summary>
        public TaskViewSetups.teSetupsDisplayState SetupsDisplayState;
        /// <summary>
        /// Firmware version belonging to the shown setup: taken from Open, or from the connected
        /// device once a read completes. Save passes it to SaveSetups.
        /// </summary>
        private Version m_DisplayedSetupsFWVersion;
        /// <summary>
        /// Parallel to comboboxes: entry i of each array is the label and the editor of the same
        /// row, in top-to-bottom order.
        /// </summary>
        private LabelWithBorders[] labelNames;
        private Combobox[] comboboxes;
        /// <summary>
        /// Threshold display lists for the flat alarm, one per unit, each with 121 entries. A
        /// combobox value is the position in the list, so the stored threshold is an index from 0
        /// to 120.
        /// </summary>
        private string[] m_astrV_mAlarmThrs;
        private string[] m_astrA_mAlarmThrs;
        private string[] m_astrW_m2AlarmThrs;
        private string[] m_astrmW_m2AlarmThrs;
        private string[] m_astrPercentAlarmThrs;
        /// <summary>
        /// Set after the first FillComboboxes call so that the fixed lists are built only once.
        /// </summary>
        private bool m_fComboboxesFilled;
        /// <summary>
        /// The one setup this control edits, reads, sends and saves. Open swaps in the caller's
        /// object instead of copying its fields.
        /// </summary>
        private CSetup520 m_CurrentSetup520 = new CSetup520();

        /// <summary>
        /// Must be set before any setup is displayed, because DisplaySetup520 calls DisplayingSetup
        /// on it without a null check.
        /// </summary>
        public TaskViewSetups Owner;

        /// <summary>
        /// Builds the designer controls, groups them into the row arrays, restyles every row and
        /// prepares the threshold string lists. No combobox has data yet; that happens on the first
        /// display.
        /// </summary>
        public Setups520Control()
        {
            this.InitializeComponent();

            // The order here matches the docked order set by the designer, with AvgTime at the top
            // and SpatialMode at the bottom. The load handler relies on the last entry being the
            // lowest row.
            this.labelNames = new LabelWithBorders[] 
            { 
                this.labelDeviceSetupAvgTime, 
                this.labelDeviceSetupUnit, 
                this.labelDeviceSetupAlarmFct, 
                this.labelDeviceSetupAlarmN, 
                this.labelDeviceSetupAlarmS,  
                this.labelDeviceSetupBacklight, 
                this.labelDeviceSetupAutoPower, 
                this.labelDeviceSetupAutoZero, 
                this.labelDeviceSetupSpatialMode 
            };
            this.comboboxes = new Combobox[] 
            { 
                this.comboboxAvgTime, 
                this.comboboxUnit, 
                this.comboboxAlarmFunction, 
                this.comboboxAlarmThrN, 
                this.comboboxAlarmThrS,
                this.comboboxAutoLight, 
                this.comboboxAutoPower, 
                this.comboboxAutoZero, 
                this.comboboxSpatialMode 
            };

            // Overrides the designer look of each label with gray right and bottom borders, a 10
            // px left indent and a fixed height of 23.
            for (int i = 0; i < this.labelNames.Length; i++)
            {
                // The designer left AutoSize on; switching it off is needed, or the label would
                // size itself to its text and the 23 px height below would not hold.
                this.labelNames[i].AutoSize = false;
                this.labelNames[i].BackColor = System.Drawing.Color.White;
                this.labelNames[i].BorderBottom = true;
                this.labelNames[i].BorderBottomLineColor = System.Drawing.Color.Gray;
                this.labelNames[i].BorderRight = true;
                this.labelNames[i].BorderRightLineColor = System.Drawing.Color.Gray;
                this.labelNames[i].Margin = new Padding(0);
                this.labelNames[i].Padding = new Padding(10, 4, 0, 0);
                this.labelNames[i].Height = 23;
            }
            // Gives each combobox the same 23 px height and bottom border as its label, so the two
            // panels line up row for row.
            for (int i = 0; i < this.comboboxes.Length; i++)
            {
                this.comboboxes[i].BackColor = System.Drawing.Color.White;
                this.comboboxes[i].BorderBottom = true;
                this.comboboxes[i].BorderBottomLineColor = System.Drawing.Color.Gray;
                this.comboboxes[i].Padding = new Padding(0, 0, 0, 1);
                this.comboboxes[i].Height = 23;
                // All nine comboboxes share one handler, which tells them apart by the sender.
                this.comboboxes[i].SelectedComboboxItemChanged += new SelectedComboboxItemChangedDelegate(this.combobox_SelectedComboboxItemChanged);
            }

            // These lists must exist before FillComboboxes and FillComboboxAlarmThrN read them;
            // both are called only later, from DisplaySetup520.
            this.InitAlarmThrsStringsN();
            this.InitAlarmThrsStringsS();
        }


        /// <summary>
        /// Builds the four flat-alarm threshold lists. Each entry is a number and a prefix ending
        /// in a space, to which the unit text from GetUnitString is appended. Every list has 121
        /// entries, so the same index is valid in all four.
        /// </summary>
        private void InitAlarmThrsStringsN()
        {
            // The unit text is appended to each entry, so "1.00 " becomes "1.00 " followed by the
            // V_m unit string, and "100 m" gains the unit after its prefix.
            string sUnitString = CSharedObjects.GetUnitString(teNBM.V_m);
            m_astrV_mAlarmThrs = new string[] { "100 m", "110 m", "125 m", "140 m", "160 m", "180 m", "200 m", "225 m", "250 m", "280 m",
                                                          "320 m", "360 m", "400 m", "450 m", "500 m", "560 m", "630 m", "710 m", "800 m", "900 m",
                                                          "1.00 ", "1.10 ", "1.25 ", "1.40 ", "1.60 ", "1.80 ", "2.00 ", "2.25 ", "2.50 ", "2.80 ",
                                                          "3.20 ", "3.60 ", "4.00 ", "4.50 ", "5.00 ", "5.60 ", "6.30 ", "7.10 ", "8.00 ", "9.00 ",
                                                          "10.0 ", "11.0 ", "12.5 ", "14.0 ", "16.0 ", "18.0 ", "20.0 ", "22.5 ", "25.0 ", "28.0 ",
                                                          "32.0 ", "36.0 ", "40.0 ", "45.0 ", "50.0 ", "56.0 ", "63.0 ", "71.0 ", "80.0 ", "90.0 ",
                                                          "100 ", "110 ", "125 ", "140 ", "160 ", "180 ", "200 ", "225 ", "250 ", "280 ",
                                                          "320 ", "360 ", "400 ", "450 ", "500 ", "560 ", "630 ", "710 ", "800 ", "900 ",
                                                          "1.00 k", "1.10 k", "1.25 k", "1.40 k", "1.60 k", "1.80 k", "2.00 k", "2.25 k", "2.50 k", "2.80 k",
                                                          "3.20 k", "3.60 k", "4.00 k", "4.50 k", "5.00 k", "5.60 k", "6.30 k", "7.10 k", "8.00 k", "9.00 k",
                                                          "10.0 k", "11.0 k", "12.5 k", "14.0 k", "16.0 k", "18.0 k", "20.0 k", "22.5 k", "25.0 k", "28.0 k",
                                                          "32.0 k", "36.0 k", "40.0 k", "45.0 k", "50.0 k", "56.0 k", "63.0 k", "71.0 k", "80.0 k", "90.0 k",
                                                          "100 k" 
                                                          };
            // Appends the unit in place; the array elements are replaced by the longer strings.
            for (int i = 0; i < m_astrV_mAlarmThrs.Length; i++)
            {
                m_astrV_mAlarmThrs[i] += sUnitString;
            }

            sUnitString = CSharedObjects.GetUnitString(teNBM.A_m);
            // A/m list: index 0 is "250 µ" and index 20 is "2.50 m", while index 20 of the V/m
            // list is "1.00 ".
            m_astrA_mAlarmThrs = new string[] { "250 µ", "280 µ", "320 µ", "360 µ", "400 µ", "450 µ", "500 µ", "560 µ", "630 µ", "710 µ",
                                                          "800 µ", "900 µ", "1.00 m", "1.10 m", "1.25 m", "1.40 m", "1.60 m", "1.80 m", "2.00 m", "2.25 m", 
                                                          "2.50 m", "2.80 m", "3.20 m", "3.60 m", "4.00 m", "4.50 m", "5.00 m", "5.60 m", "6.30 m", "7.10 m", 
                                                          "8.00 m", "9.00 m", "10.0 m", "11.0 m", "12.5 m", "14.0 m", "16.0 m", "18.0 m", "20.0 m", "22.5 m", 
                                                          "25.0 m", "28.0 m", "32.0 m", "36.0 m", "40.0 m", "45.0 m", "50.0 m", "56.0 m", "63.0 m", "71.0 m", 
                                                          "80.0 m", "90.0 m", "100 m", "110 m", "125 m", "140 m", "160 m", "180 m", "200 m", "225 m", 
                                                          "250 m", "280 m", "320 m", "360 m", "400 m", "450 m", "500 m", "560 m", "630 m", "710 m", 
                                                          "800 m", "900 m", "1.00 ", "1.10 ", "1.25 ", "1.40 ", "1.60 ", "1.80 ", "2.00 ", "2.25 ", 
                                                          "2.50 ", "2.80 ", "3.20 ", "3.60 ", "4.00 ", "4.50 ", "5.00 ", "5.60 ", "6.30 ", "7.10 ", 
                                                          "8.00 ", "9.00 ", "10.0 ", "11.0 ", "12.5 ", "14.0 ", "16.0 ", "18.0 ", "20.0 ", "22.5 ", 
                                                          "25.0 ", "28.0 ", "32.0 ", "36.0 ", "40.0 ", "45.0 ", "50.0 ", "56.0 ", "63.0 ", "71.0 ", 
                                                          "80.0 ", "90.0 ", "100 ", "110 ", "125 ", "140 ", "160 ", "180 ", "200 ", "225 ", 
                                                          "250 "
                                                          };            
            for (int i = 0; i < m_astrA_mAlarmThrs.Length; i++)
            {
                m_astrA_mAlarmThrs[i] += sUnitString;
            }
            
            sUnitString = CSharedObjects.GetUnitString(teNBM.W_m2);
            m_astrW_m2AlarmThrs = new string[] { "25.0 µ", "32.0 µ", "40.0 µ", "50.0 µ", "63.0 µ", "80.0 µ", "100 µ", "125 µ", "160 µ", "200 µ", 
                                                           "250 µ", "320 µ", "400 µ", "500 µ", "630 µ", "800 µ", "1.00 m", "1.25 m", "1.60 m", "2.00 m", 
                                                           "2.50 m", "3.20 m", "4.00 m", "5.00 m", "6.30 m", "8.00 m", "10.0 m", "12.5 m", "16.0 m", "20.0 m", 
                                                           "25.0 m", "32.0 m", "40.0 m", "50.0 m", "63.0 m", "80.0 m", "100 m", "125 m", "160 m", "200 m", 
                                                           "250 m", "320 m", "400 m", "500 m", "630 m", "800 m", "1.00 ", "1.25 ", "1.60 ", "2.00 ", 
                                                           "2.50 ", "3.20 ", "4.00 ", "5.00 ", "6.30 ", "8.00 ", "10.0 ", "12.5 ", "16.0 ", "20.0 ", 
                                                           "25.0 ", "32.0 ", "40.0 ", "50.0 ", "63.0 ", "80.0 ", "100 ", "125 ", "160 ", "200 ", 
                                                           "250 ", "320 ", "400 ", "500 ", "630 ", "800 ", "1.00 k", "1.25 k", "1.60 k", "2.00 k", 
                                                           "2.50 k", "3.20 k", "4.00 k", "5.00 k", "6.30 k", "8.00 k", "10.0 k", "12.5 k", "16.0 k", "20.0 k", 
                                                           "25.0 k", "32.0 k", "40.0 k", "50.0 k", "63.0 k", "80.0 k", "100 k", "125 k", "160 k", "200 k", 
                                                           "250 k", "320 k", "400 k", "500 k", "630 k", "800 k", "1.00 M", "1.25 M", "1.60 M", "2.00 M", 
                                                           "2.50 M", "3.20 M", "4.00 M", "5.00 M", "6.30 M", "8.00 M", "10.0 M", "12.5 M", "16.0 M", "20.0 M", 
                                                           "25.0 M" 
                                                           };
            for (int i = 0; i < m_astrW_m2AlarmThrs.Length; i++)
            {
                m_astrW_m2AlarmThrs[i] += sUnitString;
            }
            
            // This list uses the mW_cm2 unit text with its first 'm' removed, and the entries
            // carry their own prefix, from "n" up to "k", in that place.
            sUnitString = CSharedObjects.GetUnitString(teNBM.mW_cm2);
            // The unit text must contain an 'm'. Otherwise IndexOf returns -1 and Remove throws
            // ArgumentOutOfRangeException.
            int index = sUnitString.IndexOf('m');
            sUnitString = sUnitString.Remove(index, 1);
            m_astrmW_m2AlarmThrs = new string[] { "2.50 n", "3.20 n", "4.00 n", "5.00 n", "6.30 n", "8.00 n", "10.0 n", "12.5 n", "16.0 n", "20.0 n", 
                                                          "25.0 n", "32.0 n", "40.0 n", "50.0 n", "63.0 n", "80.0 n", "100 n", "125 n", "160 n", "200 n", 
                                                          "250 n", "320 n", "400 n", "500 n", "630 n", "800 n", "1.00 µ", "1.25 µ", "1.60 µ", "2.00 µ", 
                                                          "2.50 µ", "3.20 µ", "4.00 µ", "5.00 µ", "6.30 µ", "8.00 µ", "10.0 µ", "12.5 µ", "16.0 µ", "20.0 µ", 
                                                          "25.0 µ", "32.0 µ", "40.0 µ", "50.0 µ", "63.0 µ", "80.0 µ", "100 µ", "125 µ", "160 µ", "200 µ", 
                                                          "250 µ", "320 µ", "400 µ", "500 µ", "630 µ", "800 µ", "1.00 m", "1.25 m", "1.60 m", "2.00 m", 
                                                          "2.50 m", "3.20 m", "4.00 m", "5.00 m", "6.30 m", "8.00 m", "10.0 m", "12.5 m", "16.0 m", "20.0 m", 
                                                          "25.0 m", "32.0 m", "40.0 m", "50.0 m", "63.0 m", "80.0 m", "100 m", "125 m", "160 m", "200 m", 
                                                          "250 m", "320 m", "400 m", "500 m", "630 m", "800 m", "1.00 ", "1.25 ", "1.60 ", "2.00 ", 
                                                          "2.50 ", "3.20 ", "4.00 ", "5.00 ", "6.30 ", "8.00 ", "10.0 ", "12.5 ", "16.0 ", "20.0 ", 
                                                          "25.0 ", "32.0 ", "40.0 ", "50.0 ", "63.0 ", "80.0 ", "100 ", "125 ", "160 ", "200 ", 
                                                          "250 ", "320 ", "400 ", "500 ", "630 ", "800 ", "1.00 k", "1.25 k", "1.60 k", "2.00 k", 
                                                          "2.50 k" 
                                                          };        
            for (int i = 0; i < m_astrmW_m2AlarmThrs.Length; i++)
            {
                m_astrmW_m2AlarmThrs[i] += sUnitString;
            }
        }


        /// <summary>
        /// Builds the shaped-alarm threshold list in percent: 51 entries from "0.100 %" at index 0
        /// to "10000 %" at index 50, with index 10 being "1.00 %".
        /// </summary>
        private void InitAlarmThrsStringsS()
        {
            string sPercent = " %";
            // The steps repeat per decade (1.00, 1.25, 1.60, 2.00, 2.50, 3.20, 4.00, 5.00, 6.30,
            // 8.00), so every 10 positions the value grows tenfold.
            m_astrPercentAlarmThrs = new string[] { "0.100", "0.125", "0.160", "0.200", "0.250", "0.320", "0.400", "0.500", "0.630", "0.800", 
                                                              "1.00", "1.25", "1.60", "2.00", "2.50", "3.20", "4.00", "5.00", "6.30", "8.00", 
                                                              "10.0", "12.5", "16.0", "20.0", "25.0", "32.0", "40.0", "50.0", "63.0", "80.0", 
                                                              "100", "125", "160", "200", "250", "320", "400", "500", "630", "800", 
                                                              "1000", "1250", "1600", "2000", "2500", "3200", "4000", "5000", "6300", "8000", 
                                                              "10000" };
            for (int i = 0; i < m_astrPercentAlarmThrs.Length; i++)
            {
                m_astrPercentAlarmThrs[i] += sPercent;
            }
        }


        /// <summary>
        /// Replaces the designer placeholder texts with dictionary entries keyed by each label's
        /// control name. A fixed English tag in parentheses is added after each one.
        /// </summary>
        private void AssignMultilingualTexts()
        {
            // The key is the Name property, so renaming a label changes which dictionary entry is
            // looked up.
            this.labelDeviceSetupAvgTime.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAvgTime.Name) + " (AVG TIME)";
            this.labelDeviceSetupUnit.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupUnit.Name) + " (UNIT)";
            this.labelDeviceSetupAlarmFct.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAlarmFct.Name) + " (ALARM)";
            this.labelDeviceSetupAlarmN.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAlarmN.Name) + " (LIMIT FLAT)";
            this.labelDeviceSetupAlarmS.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAlarmS.Name) + " (LIMIT SHAP)";
            this.labelDeviceSetupBacklight.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupBacklight.Name) + " (BACKLIGHT)";
            this.labelDeviceSetupAutoPower.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAutoPower.Name) + " (AUTO-OFF)";
            this.labelDeviceSetupAutoZero.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupAutoZero.Name) + " (AUTO-ZERO)";
            this.labelDeviceSetupSpatialMode.Text = CDictionary.GetDictionaryEntry(this.labelDeviceSetupSpatialMode.Name) + " (SPATIAL)";
        }


        /// <summary>
        /// Binds the fixed value lists to eight comboboxes. AlarmThrN is left out because its list
        /// depends on the unit and is rebuilt by FillComboboxAlarmThrN. Each entry pairs the stored
        /// value with its display text.
        /// </summary>
        private void FillComboboxes()
        {
            // Later calls return at once, so languages or units that change after the first
            // display are not reflected in these lists.
            if (this.m_fComboboxesFilled == true)
            {
                return;
            }

            // The averaging-time choices come whole from CAverageTimes; the combobox value is
            // whatever that class pairs with each text.
            CValueDisplayPair[] astrDisplayedValues = CAverageTimes.GetValueDisplayPairs();
            this.comboboxAvgTime.DataSource = astrDisplayedValues;

            // Unit entries carry the teNBM value itself, which the change handler casts back to
            // teNBM.
            this.comboboxUnit.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(teNBM.V_m, CSharedObjects.GetUnitString(teNBM.V_m)),
                                                                     new CValueDisplayPair(teNBM.A_m, CSharedObjects.GetUnitString(teNBM.A_m)),
                                                                     new CValueDisplayPair(teNBM.mW_cm2, CSharedObjects.GetUnitString(teNBM.mW_cm2)),
                                                                     new CValueDisplayPair(teNBM.W_m2, CSharedObjects.GetUnitString(teNBM.W_m2))};

            this.comboboxAlarmFunction.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(teNBM.ALARM_NORMAL, CDictionary.GetDictionaryEntry(teNBM.ALARM_NORMAL.ToString())), 
                                                                              new CValueDisplayPair(teNBM.ALARM_SHAPED, CDictionary.GetDictionaryEntry(teNBM.ALARM_SHAPED.ToString()))}; 

            // The value of each shaped-threshold entry is its index, 0 to 50, matching how
            // AlarmThresholdShaped is stored.
            astrDisplayedValues = new CValueDisplayPair[this.m_astrPercentAlarmThrs.Length];
            for (int i = 0; i < this.m_astrPercentAlarmThrs.Length; i++)
            {
                astrDisplayedValues[i] = new CValueDisplayPair(i, this.m_astrPercentAlarmThrs[i]);
            }
            this.comboboxAlarmThrS.DataSource = astrDisplayedValues;

            // Backlight uses -1 for the dictionary's OFF text and int.MaxValue for ON, with the
            // seconds in between stored as plain numbers such as 30.
            this.comboboxAutoLight.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(-1, CDictionary.GetDictionaryEntry(teNBM.OFF.ToString())),
                                                                          new CValueDisplayPair(5, "5 s"), new CValueDisplayPair(10, "10 s"), new CValueDisplayPair(30, "30 s"), new CValueDisplayPair(60, "60 s"),
                                                                          new CValueDisplayPair(int.MaxValue, CDictionary.GetDictionaryEntry(teNBM.ON.ToString())) };

            // Auto-off and auto-zero share the same choices: 6, 15, 30 or 60 shown as minutes, and
            // -1 for OFF.
            this.comboboxAutoPower.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(6, "6 min"), new CValueDisplayPair(15, "15 min"), 
                                                                          new CValueDisplayPair(30, "30 min"), new CValueDisplayPair(60, "60 min"), new CValueDisplayPair(-1, CDictionary.GetDictionaryEntry(teNBM.OFF.ToString())) };

            this.comboboxAutoZero.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(6, "6 min"), new CValueDisplayPair(15, "15 min"), 
                                                                         new CValueDisplayPair(30, "30 min"), new CValueDisplayPair(60, "60 min"), new CValueDisplayPair(-1, CDictionary.GetDictionaryEntry(teNBM.OFF.ToString())) };

            this.comboboxSpatialMode.DataSource = new CValueDisplayPair[] { new CValueDisplayPair(teNBM.SPHERICAL, CDictionary.GetDictionaryEntry(teNBM.SPHERICAL.ToString())), 
                                                                            new CValueDisplayPair(teNBM.PEAK, CDictionary.GetDictionaryEntry(teNBM.PEAK.ToString())) };

            this.m_fComboboxesFilled = true;
        }
        /// <summary>
        /// Binds the flat-threshold combobox to the list for the given unit, with each entry's
        /// value being its index. Any unit other than V_m, A_m and W_m2 falls through to the list
        /// built for mW_cm2.
        /// </summary>
        private void FillComboboxAlarmThrN(teNBM Unit)
        {
            string[] astrAlarmThrs_N;

            if (Unit == teNBM.V_m)
            {
                astrAlarmThrs_N = m_astrV_mAlarmThrs;
            }
            else if (Unit == teNBM.A_m)
            {
                astrAlarmThrs_N = m_astrA_mAlarmThrs;
            }
            else if (Unit == teNBM.W_m2)
            {
                astrAlarmThrs_N = m_astrW_m2AlarmThrs;
            }
            else
            {
                astrAlarmThrs_N = m_astrmW_m2AlarmThrs;
            }

            // The old items are cleared before the new data source is set, so the list never mixes
            // two units.
            comboboxAlarmThrN.Clear();
            // Value i maps to text i. Switching from V/m to A/m keeps index 20 but shows "2.50 m"
            // plus the A/m unit instead of "1.00 " plus V/m.
            CValueDisplayPair[] astrDisplayedValues = new CValueDisplayPair[astrAlarmThrs_N.Length];
            for (int i = 0; i < astrAlarmThrs_N.Length; i++)
            {
                astrDisplayedValues[i] = new CValueDisplayPair(i, astrAlarmThrs_N[i]);
            }
            this.comboboxAlarmThrN.DataSource = astrDisplayedValues;
        }
        

        /// <summary>
        /// Starts the read chain by asking for the averaging time. Every later step is queued by
        /// HandleGetSetupPara, so this call returns before any value has arrived.
        /// </summary>
        public void ReadFromDevice()
        {
            this.m_nGetSetupParaState = 0;
			// The averaging time is always the first request, because state 0 in
			// HandleGetSetupPara parses its reply as an integer.
			CGetAveragingTimeCmd oGetAveragingTimeCmd = new CGetAveragingTimeCmd();
            oGetAveragingTimeCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleGetSetupPara);
            CSharedObjects.CommManager.EnqueueCmd(0, oGetAveragingTimeCmd);
        }


        /// <summary>
        /// Starts the write chain with the averaging time taken from the current setup.
        /// HandleSetSetupPara sends the remaining fields in the same order as the read chain.
        /// </summary>
        public void SendToDevice()
        {
            this.m_nSetSetupParaState = 0;
			CSetAveragingTimeCmd oCmd = new CSetAveragingTimeCmd();
            // The value is taken now; the other fields are read from m_CurrentSetup520 only as
            // each step is reached, so edits made during the chain can still be sent.
            oCmd.AveragingTime = this.m_CurrentSetup520.AveragingTime;
            oCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetSetupPara);
            CSharedObjects.CommManager.EnqueueCmd(0, oCmd);
        }


        /// <summary>
        /// Writes the current setup to a path with a product prefix inserted: "520_" when a 520
        /// device is connected, and "510_" otherwise. In the second case it also sets the copy flag
        /// passed to SaveSetups.
        /// </summary>
        public void Save(string FileName)
        {
            string sPath;
            bool fCopyAsNBM510Setup = false;
            if (CSharedObjects.ConnectedDeviceIs520)
            {
                sPath = CSetupSet.InsertProductNameInPath(FileName, "520_");
            }
            else
            {
                sPath = CSetupSet.InsertProductNameInPath(FileName, "510_");
                fCopyAsNBM510Setup = true;
            }
            // Only the single current setup is written, together with the firmware version
            // recorded for it.
            CSetupSet.SaveSetups(sPath, new CSetup520[] { this.m_CurrentSetup520 }, fCopyAsNBM510Setup, this.m_DisplayedSetupsFWVersion);
        }


        /// <summary>
        /// Shows a setup loaded from a file. The state and version change in every case, but the
        /// setup is replaced only when the array has at least one entry.
        /// </summary>
        public void Open(CSetup520[] Setups, Version FWVersion)
        {
            this.m_DisplayedSetupsFWVersion = FWVersion;
            this.SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.LOADED_SETUP;

            // An empty array keeps the previous setup, which is then shown again under the
            // LOADED_SETUP state. Entries after the first are ignored.
            if (Setups.Length > 0)
            {
                m_CurrentSetup520 = Setups[0];
            }
            this.DisplaySetup520();
        }


        /// <summary>
        /// Forgets that the shown setup came from the device; a setup loaded from a file is not
        /// affected.
        /// </summary>
        public void ClearReadOutSetups()
        {
            if (this.SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP)
            {
                this.SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.NO_SETUP;
            }
        }


        /// <summary>
        /// Pushes every field of the current setup into its combobox and then tells the owner. It
        /// is used both after Open and at the end of the read chain.
        /// </summary>
        private void DisplaySetup520()
        {
            this.FillComboboxes();

            // The flat-threshold list must be built for the current unit before its index is
            // selected below, or the index would point into the wrong list or none.
            this.FillComboboxAlarmThrN(m_CurrentSetup520.Unit);

            // Each SelectedValue must be one of the values bound in FillComboboxes; for example,
            // AutoLightOff must be -1, 5, 10, 30, 60 or int.MaxValue.
            this.comboboxAvgTime.SelectedValue = this.m_CurrentSetup520.AveragingTime;
			this.comboboxUnit.SelectedValue = this.m_CurrentSetup520.Unit;
			this.comboboxAlarmFunction.SelectedValue = this.m_CurrentSetup520.AlarmFunction;
			this.comboboxAlarmThrN.SelectedValue = this.m_CurrentSetup520.AlarmThresholdNormal;
			this.comboboxAlarmThrS.SelectedValue = this.m_CurrentSetup520.AlarmThresholdShaped;
			this.comboboxAutoLight.SelectedValue = this.m_CurrentSetup520.AutoLightOff;
			this.comboboxAutoPower.SelectedValue = this.m_CurrentSetup520.AutoPowerOff;
			this.comboboxAutoZero.SelectedValue = this.m_CurrentSetup520.AutoZeroInterval;
			this.comboboxSpatialMode.SelectedValue = this.m_CurrentSetup520.SpatialAvgMode;

            // Throws NullReferenceException if Owner has not been set.
            this.Owner.DisplayingSetup(this);
        }

        /// <summary>
        /// Reply handler of the read chain. It stores the value from the reply that matches the
        /// current step, builds the request for the next field and queues it with itself as
        /// handler. After the last field it records the device firmware version, marks the setup as
        /// read out and displays it.
        /// </summary>
        private void HandleGetSetupPara(CResponse Resp)
        {
            CIntegerResp RespInteger;
            CStringResp RespString;
            CEnumIntResp RespEnumInt;
            CEnumResp RespEnum;
            CCommand oCmd = null;

            // Trace: the averaging-time reply arrives in state 0, which raises the state to 1, and
            // the shared code below raises it to 2. The unit reply is then parsed in case 2, the
            // alarm reply in case 3, and so on up to the spatial-mode reply in case 9.
            switch (this.m_nGetSetupParaState)
            {
                // Each case casts Resp to the type its request returns; a reply of another type
                // throws InvalidCastException.
                case 0: 
                    RespInteger = (CIntegerResp)Resp;
                    this.m_CurrentSetup520.AveragingTime = RespInteger.nParam01;

					oCmd = new CGetResultUnitCmd();
					((CGetResultUnitCmd)oCmd).EnumMode = true;
                    // This extra step, added to the one below, makes the unit reply land in case
                    // 2; state 1 has no case.
                    this.m_nGetSetupParaState++;
                    break;

                // The unit was requested in EnumMode, so the reply comes back as an enum response.
                case 2:
                    RespEnum = (CEnumResp)Resp;
                    this.m_CurrentSetup520.Unit = RespEnum.eParam01;

					oCmd = new CGetAlarmCmd();
                    break;

                case 3:
                    RespString = (CStringResp)Resp;
                    this.m_CurrentSetup520.AlarmFunction = RespString.eParam01;

					oCmd = new CGetAlarmThrNormalCmd();
                    break;

                case 4:
                    RespInteger = (CIntegerResp)Resp;
                    this.m_CurrentSetup520.AlarmThresholdNormal = RespInteger.nParam01;

					oCmd = new CGetAlarmThrShapedCmd();
                    break;

                case 5:
                    RespInteger = (CIntegerResp)Resp;
                    this.m_CurrentSetup520.AlarmThresholdShaped = RespInteger.nParam01;

					oCmd = new CGetAutoLightCmd();
					((CGetAutoLightCmd)oCmd).EnumIntMode = true;
                    break;

                case 6:
                    RespEnumInt = (CEnumIntResp)Resp;
                    this.m_CurrentSetup520.AutoLightOff = RespEnumInt.Param01;

					oCmd = new CGetAutoPowerOffCmd();
					((CGetAutoPowerOffCmd)oCmd).EnumIntMode = true;
                    break;

                case 7:
                    RespEnumInt = (CEnumIntResp)Resp;
                    this.m_CurrentSetup520.AutoPowerOff = RespEnumInt.Param01;

					oCmd = new CGetAutoZeroIntervalCmd();
					((CGetAutoZeroIntervalCmd)oCmd).EnumIntMode = true;
                    break;

                case 8:
                    RespEnumInt = (CEnumIntResp)Resp;
                    this.m_CurrentSetup520.AutoZeroInterval = RespEnumInt.Param01;

					oCmd = new CGetSpatialAvgModeCmd();
                    break;

                // Last step: nothing is queued, and the return skips the shared code below.
                case 9:
                    RespString = (CStringResp)Resp;
                    this.m_CurrentSetup520.SpatialAvgMode = RespString.eParam01;

                    // The version is taken from the device at the end of the chain, so Save
                    // records the firmware that produced these values.
                    this.m_DisplayedSetupsFWVersion = CSharedObjects.ConnectedDeviceFWVersion;
                    this.SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP;
                    this.DisplaySetup520();
                    return;
            }
            // If the link is down, no further request is queued. The chain then ends quietly, with
            // the setup partly updated and not displayed.
            if (oCmd != null && CSharedObjects.CommManager.IsConnected == true)
            {
                this.m_nGetSetupParaState++;
                oCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleGetSetupPara);
                CSharedObjects.CommManager.EnqueueCmd(0, oCmd);
            }
        }


        /// <summary>
        /// Reply handler of the write chain. Each device acknowledgement triggers the command for
        /// the next field, sent in the same field order as the read chain. The reply to the last
        /// command shows the success dialog.
        /// </summary>
        private void HandleSetSetupPara(CResponse Resp)
        {
            CErrorCodeResp RespError = (CErrorCodeResp)Resp;
            // An error code is logged and ends the chain, and the user is told instead of the
            // success box. The logged state is the step about to run, not the one that failed: 0
            // means the averaging-time reply, 2 the unit reply, 3 the alarm-function reply.
            if (RespError.SuccessfullyParsed == true && RespError.ErrorCode != (int)EnumDevice.EErrors.EM_NO_ERROR)
            {
                Trace.WriteLine("0150\t" + RespError.ErrorCode + " " + this.m_nSetSetupParaState);
                Trace.Flush();
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsNotSentText").Replace("$01$", RespError.ErrorCode.ToString()), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                return;
            }

            // A reply that is not SuccessfullyParsed skips the error branch above, so the chain
            // carries on as if the step had succeeded.
            CCommand oCmd = null;
            switch (this.m_nSetSetupParaState)
            {
                // Trace: the reply to the averaging time arrives in state 0 and queues the unit,
                // and the two increments take the state to 2. The unit reply then queues the alarm
                // function in case 2, through to case 8, which queues the spatial mode and leaves
                // the state at 9.
                case 0:
					oCmd = new CSetResultUnitCmd();
					((CSetResultUnitCmd)oCmd).EnumMode = true;
                    ((CSetResultUnitCmd)oCmd).eUnit = this.m_CurrentSetup520.Unit;

                    // Together with the increment below, this skips state 1, just as in
                    // HandleGetSetupPara.
                    this.m_nSetSetupParaState++;
                    break;

                case 2:
					oCmd = new CSetAlarmCmd();
                    ((CSetAlarmCmd)oCmd).AlarmFunction = this.m_CurrentSetup520.AlarmFunction.ToString();
                    break;

                case 3:
					oCmd = new CSetAlarmThrNormalCmd();
					((CSetAlarmThrNormalCmd)oCmd).AlarmThreshold = this.m_CurrentSetup520.AlarmThresholdNormal;
                    break;

                case 4:
					oCmd = new CSetAlarmThrShapedCmd();
					((CSetAlarmThrShapedCmd)oCmd).AlarmThreshold = this.m_CurrentSetup520.AlarmThresholdShaped;
                    break;

                case 5:
					oCmd = new CSetAutoLightCmd();
					((CSetAutoLightCmd)oCmd).EnumIntMode = true;
                    ((CSetAutoLightCmd)oCmd).nAutoLight = this.m_CurrentSetup520.AutoLightOff;
                    break;

                case 6:
					oCmd = new CSetAutoPowerOffCmd();
					((CSetAutoPowerOffCmd)oCmd).EnumIntMode = true;
                    ((CSetAutoPowerOffCmd)oCmd).nAutoPowerOff = this.m_CurrentSetup520.AutoPowerOff;
                    break;

                case 7:
					oCmd = new CSetAutoZeroIntervalCmd();
					((CSetAutoZeroIntervalCmd)oCmd).EnumIntMode = true;
                    ((CSetAutoZeroIntervalCmd)oCmd).nAutoZeroInterval = this.m_CurrentSetup520.AutoZeroInterval;
                    break;

                case 8:
					oCmd = new CSetSpatialAvgModeCmd();
                    ((CSetSpatialAvgModeCmd)oCmd).SpatialAvgMode = this.m_CurrentSetup520.SpatialAvgMode.ToString();
                    break;

                // Reached on the reply to the spatial-mode command when no step was rejected. If
                // the link dropped earlier, the chain stopped and this dialog never appears.
                case 9:
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsSentText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.INFORMATION);
                    return;
            }
            // As in the read chain, a lost connection stops the sequence here, with some fields
            // already written to the device.
            if (oCmd != null && CSharedObjects.CommManager.IsConnected == true)
            {
                this.m_nSetSetupParaState++;
                oCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetSetupPara);
                CSharedObjects.CommManager.EnqueueCmd(0, oCmd);
            }
        }


        /// <summary>
        /// Runs once the control loads. It sizes both panels to the stacked label rows and then
        /// loads the localized label texts.
        /// </summary>
        private void Setups520Control_Load(object sender, EventArgs e)
        {
            // With all nine labels 23 px high and docked top, the last one ends at 9 × 23 = 207,
            // so both panels become 212 high.
            int nBottom = this.labelNames[this.labelNames.Length - 1].Bottom + 5;
            this.panelLeft.Height = nBottom;
            this.panelRight.Height = nBottom;

            // Runs here rather than in the constructor, so the dictionary texts overwrite the
            // designer placeholders after creation.
            this.AssignMultilingualTexts();
        }


        /// <summary>
        /// Copies the new selection of whichever combobox changed into the matching field of the
        /// current setup. SelectedValue is unboxed directly, so it must hold an int or a teNBM of
        /// the expected kind.
        /// </summary>
        private void combobox_SelectedComboboxItemChanged(object sender, EventArgs e)
        {
            if (sender == this.comboboxAvgTime)
            {
                this.m_CurrentSetup520.AveragingTime = (int)this.comboboxAvgTime.SelectedValue;
            }
            else if (sender == this.comboboxUnit)
            {
                // Changing the unit also rebuilds the flat-threshold list, because its texts
                // depend on the unit.
                this.m_CurrentSetup520.Unit = (teNBM)this.comboboxUnit.SelectedValue;

                FillComboboxAlarmThrN(m_CurrentSetup520.Unit);
                // The stored index is reselected in the new list, so the position stays the same
                // while the shown value changes; all four lists have 121 entries, so the index
                // stays in range.
                comboboxAlarmThrN.SelectedValue = this.m_CurrentSetup520.AlarmThresholdNormal;
            }
            else if (sender == this.comboboxAlarmFunction)
            {
                this.m_CurrentSetup520.AlarmFunction = (teNBM)this.comboboxAlarmFunction.SelectedValue;
            }
            else if (sender == this.comboboxAlarmThrN)
            {
                this.m_CurrentSetup520.AlarmThresholdNormal = (int)this.comboboxAlarmThrN.SelectedValue;
            }
            else if (sender == this.comboboxAlarmThrS)
            {
                this.m_CurrentSetup520.AlarmThresholdShaped = (int)this.comboboxAlarmThrS.SelectedValue;
            }
            else if (sender == this.comboboxAutoLight)
            {
                this.m_CurrentSetup520.AutoLightOff = (int)this.comboboxAutoLight.SelectedValue;
            }
            else if (sender == this.comboboxAutoPower)
            {
                this.m_CurrentSetup520.AutoPowerOff = (int)this.comboboxAutoPower.SelectedValue;
            }
            else if (sender == this.comboboxAutoZero)
            {
                this.m_CurrentSetup520.AutoZeroInterval = (int)this.comboboxAutoZero.SelectedValue;
            }
            else if (sender == this.comboboxSpatialMode)
            {
                this.m_CurrentSetup520.SpatialAvgMode = (teNBM)this.comboboxSpatialMode.SelectedValue;
            }
        }
    }
}
