/*
 * Fills a two-row header control from one stored dataset: device model and serial, standard and
 * part number, date and time, frequency and GPS position. DatasetToDisplayChanged writes the value
 * labels and keeps the dataset in m_DatasetToDisplay. On load, outside the designer,
 * AssignMultilingualTexts sets the translated captions and lines up the value columns.
 * RegisterToEvents then hooks four static format events, whose handlers rewrite the date, time,
 * coordinates or altitude from the kept dataset. Dispose unhooks those handlers again. Derived
 * views use the protected members to change the date and time, the message line and the focus.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.Datasets;
using Jalvanor;
using Jalvanor.CYTANIX;
using Jalvanor.Datasets.NBM;
using Jalvanor.Forms.Controls;


namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// Base for screens that show the header of one stored dataset. It keeps the dataset last
    /// passed to DatasetToDisplayChanged so that format-change handlers can redraw from it.
    /// </summary>
    public class TaskViewDatasetBase : TaskViewBase
    {
        /// <summary>
        /// Shared by DatasetToDisplayChanged and the four format handlers; while it is null, each
        /// handler returns without touching a label.
        /// </summary>
        protected Datasets.NBM.CDataset m_DatasetToDisplay;

        public TaskViewDatasetBase()
        {
            // The designer code must run first, because every line after it uses panels and labels
            // that InitializeComponent creates.
            InitializeComponent();
            // The probe panel is hidden, and the panel with standard and part number is shown
            // instead.
            panelHeader04.Visible = false;
            panelHeaderRadman2.Visible = true;

            // Docked to the top, the message label stacks below the two docked header panels.
            labelMsgs.Dock = DockStyle.Top;
        }

        /// <summary>
        /// Null means the view has no options content. Derived views can override this to provide
        /// one.
        /// </summary>
        public virtual System.Windows.Forms.UserControl DockWindowViewOptionsContent
        {
            get { return null; }
        }

        /// <summary>
        /// Passing null clears the stored dataset but leaves the labels showing the previous
        /// header.
        /// </summary>
        public virtual void DatasetToDisplayChanged(CDataset Dataset)
        {
            // Assigned before the null check; the GPS lines below read the header through this
            // field, so they depend on this order.
            m_DatasetToDisplay = Dataset;
            if (Dataset != null)
            {
                CDatasetHeader header = Dataset.DatasetHeader;


                // device info
                string instrumentType = "";
                // Only headers whose product name contains "RADMAN2" (case-sensitive) get a model
                // string; for any other header the model label is set to empty text.
                if ( header.DeviceProductName.Contains("RADMAN2") )
                {

                    // The suffix is appended with no separator, so a header whose DeviceType reads
                    // "X" gives "RadMan 2X".
                    instrumentType = "RadMan 2";
                    // The bare catch takes any exception in the block, including one thrown by the
                    // DeviceType getter, not only a failed cast.
                    try
                    {
                        // The cast throws if the header is not a CDatasetHeaderHST_RM2. In that
                        // case the type of the connected device is appended instead, so the suffix
                        // can come from live state rather than from the stored header.
                        instrumentType += ((Jalvanor.Datasets.NBM.CDatasetHeaderHST_RM2)header).DeviceType;
                    }
                    catch
                    {
                        instrumentType += CSharedObjects.ConnectedDeviceType;
                    }
                    
                    
                }
                labelModel1.Text = instrumentType;
                labelSN1.Text = header.DeviceSerialNumber;

                // probe info
                labelModel2.Text = header.ProbeProductName;
                // These probe labels sit in panelHeader04, which the constructor hides, so the
                // values are written but not seen while that panel stays hidden.
                labelSN2.Text = header.ProbeSerialNumber;

                //standard info
                labelStandard.Visible = false;
                labelStandardValue.Text = header.StandardName;
                // The standard caption stays hidden and its value takes the caption's place, so
                // the value starts at the caption column.
                labelStandardValue.Location = labelStandard.Location;
                
                // part number info
                labelPartNumberValue.Text = header.PartNumber;

                // date time info
                DateTime dateTime = CValuesChartHelpers.CalcCorrectedDateTime(Dataset);

                // Date and time come from the same corrected value, so both labels describe one
                // instant. The format strings are read now, and the format handlers redo this when
                // a format changes later.
                labelDate.Text = dateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
                labelTime.Text = dateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);

                // A frequency is shown for frequency correction, or for an applied standard on an
                // eHST4_STND or eHST4_SCAN dataset. In every other case the caption, label and
                // value are cleared, so nothing from a previously shown dataset remains.
                if (header.IsFrequencyCorrection)
                {
                    // Correction is tested first, so it wins even when IsApplyStandard is also
                    // set, and the bold caption then uses the correction key instead of the
                    // standard key.
                    labelDSHeaderFreq.Text = CDictionary.GetDictionaryEntry("labelDSHeaderFreqCorr");
                    labelFreq.Visible = true;
                    // The same formatting call is used in the standard branch below, so the number
                    // looks alike in both cases and only the caption differs.
                    labelFreqVal.Text = CSharedObjects.FreqToVariableTriadString(header.Frequency);
                }
                else
                {
                    if (header.IsApplyStandard)
                    {
                        if ((header.DatasetType == Constants.NBM.teNBM.eHST4_STND) ||
                            (header.DatasetType == Constants.NBM.teNBM.eHST4_SCAN))
                        {
                            // Standard and scan datasets get the standard key for the bold
                            // caption, which is how this case differs on screen from frequency
                            // correction.
                            labelDSHeaderFreq.Text = CDictionary.GetDictionaryEntry("labelDSHeaderFreqStnd");
                            labelFreq.Visible = true;
                            labelFreqVal.Text = CSharedObjects.FreqToVariableTriadString(header.Frequency);
                        }
                        else
                        {
                            labelDSHeaderFreq.Text = string.Empty;
                            labelFreq.Visible = false;
                            labelFreqVal.Text = string.Empty;
                        }
                    }
                    else
                    {
                        labelDSHeaderFreq.Text = string.Empty;
                        labelFreq.Visible = false;
                        labelFreqVal.Text = string.Empty;
                    }
                }

                // gps info
                if (header.HasGPS)
                {
                    labelDSHeaderLocation.Visible = true;
                    labelLatitude.Visible = true;
                    labelLongitude.Visible = true;
                    // The coordinate format is read from the settings at this moment;
                    // HandleGPSFormatChanged repeats these two calls when that format changes.
                    labelLatitudeVal.Text = CSharedObjects.LatitudeValueToString(header.GPSLatitude, CApplicationSettings.GPSFormat);
                    labelLongitudeVal.Text = CSharedObjects.LongitudeValueToString(header.GPSLongitude, CApplicationSettings.GPSFormat);
                    // The dictionary entry is appended after the formatted altitude as a suffix.
                    labelAltitudeVal.Text = (CSharedObjects.GPSAltitudeToString(m_DatasetToDisplay.DatasetHeader.GPSAltitude, CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude"));
                    // Within this branch, latitude and longitude are shown in every case, and only
                    // the altitude depends on a further flag.
                    labelLatitudeVal.Visible = true;
                    labelLongitudeVal.Visible = true;
                    // The altitude value is shown only when the header marks the altitude as
                    // valid. Its text is still set, so a later unit change has something to
                    // refresh.
                    labelAltitudeVal.Visible = m_DatasetToDisplay.DatasetHeader.HasValidGPSAltitude;
                }
                else
                {
                    // The texts are emptied as well as hidden, so no coordinates from an earlier
                    // dataset remain if a label is shown again.
                    labelDSHeaderLocation.Visible = false;
                    labelLatitude.Visible = false;
                    labelLongitude.Visible = false;
                    labelLatitudeVal.Visible = false;
                    labelLongitudeVal.Visible = false;
                    labelAltitudeVal.Visible = false;

                    labelLatitudeVal.Text = string.Empty;
                    labelLongitudeVal.Text = string.Empty;
                    labelAltitudeVal.Text = string.Empty;
                }
            }
        }

        /// <summary>
        /// This lets derived views show a date and time other than the one the header was first
        /// drawn with.
        /// </summary>
        protected void UpdateHeaderDateTime(DateTime StoringDateTime)
        {
            // Only the labels change, not m_DatasetToDisplay. A later date or time format event
            // therefore rewrites them from the dataset's corrected time, and the value passed here
            // is lost.
            labelDate.Text = StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
            labelTime.Text = StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
        }

        protected virtual void AssignMultilingualTexts()
        {
            // The five bold captions use their own control Name as the dictionary key, so renaming
            // one of these labels changes the entry it looks up.
            labelDSHeaderDevice.Text = CDictionary.GetDictionaryEntry(labelDSHeaderDevice.Name);
            labelDSHeaderProbe.Text = CDictionary.GetDictionaryEntry(labelDSHeaderProbe.Name);
            labelDSHeaderTime.Text = CDictionary.GetDictionaryEntry(labelDSHeaderTime.Name);
            labelDSHeaderDate.Text = CDictionary.GetDictionaryEntry(labelDSHeaderDate.Name);
            labelDSHeaderLocation.Text = CDictionary.GetDictionaryEntry(labelDSHeaderLocation.Name);

            // The device and probe panels share one key per row, so both panels show the same
            // caption wording.
            labelDeviceModel.Text = CDictionary.GetDictionaryEntry("labelDSHeaderModel");
            labelProbeModel.Text = CDictionary.GetDictionaryEntry("labelDSHeaderModel");
            labelDeviceSN.Text = CDictionary.GetDictionaryEntry("labelDSHeaderSN");
            labelProbeSN.Text = CDictionary.GetDictionaryEntry("labelDSHeaderSN");

            labelFreq.Text = CDictionary.GetDictionaryEntry("labelDSHeaderFreq");
            labelLatitude.Text = CDictionary.GetDictionaryEntry("labelDSHeaderLatitude");
            labelLongitude.Text = CDictionary.GetDictionaryEntry("labelDSHeaderLongitude");

            // The standard caption reuses the model text, and the caption itself is hidden once a
            // dataset is shown.
            labelStandard.Text = CDictionary.GetDictionaryEntry("labelDSHeaderModel");
            labelPartNumber.Text = CDictionary.GetDictionaryEntry("labelPartNumber");
            //
            // Now align positions
            //
            int x = 0;
            // The value column starts 5 px right of the wider of the model and serial captions.
            // For example, a model caption at X 3 with width 92 gives x = 100. Call this only
            // after the caption texts are set, because AutoSize widths follow the translated text.
            if (labelDeviceModel.Width > labelDeviceSN.Width)
            {
                x = labelDeviceModel.Location.X;
                x = x + labelDeviceModel.Width + 5;
            }
            else
            {
                // Equal widths take this branch; with both captions at X 3 in the designer, the
                // result is the same either way.
                x = labelDeviceSN.Location.X;
                x = x + labelDeviceSN.Width + 5;
            }

            // Only X changes; each value label keeps its designer Y, so the rows stay as laid out.
            Point point = new Point(x, labelModel1.Location.Y);
            labelModel1.Location = point;
            // labelModel2 and labelSN2 sit in the hidden probe panel but are aligned as well, so
            // they are ready if that panel is shown.
            labelModel2.Location = point;

            point = new Point(x, labelSN1.Location.Y);
            labelSN1.Location = point;
            // The part number value shares the serial row and column, so it lines up with labelSN1
            // in the neighbouring panel.
            labelPartNumberValue.Location =point;
            labelSN2.Location = point;

            // The frequency value follows its caption by 5 px. With the designer sizes this is 3 +
            // 50 + 5 = 58.
            x = labelFreq.Location.X;
            x = x + labelFreq.Width + 5;

            point = new Point(x, labelFreqVal.Location.Y);
            labelFreqVal.Location = point;
        }

        /// <summary>
        /// Virtual so that derived views can hook more events; an override that skips the base call
        /// leaves the header without format updates.
        /// </summary>
        protected virtual void RegisterToEvents()
        {
            // These are static events. While the handlers stay attached, they keep this control
            // reachable and they run on every format change, so Dispose removes them.
            CSharedObjects.TimeFormatChanged += HandleTimeFormatChanged;
            CSharedObjects.DateFormatChanged += HandleDateFormatChanged;
            CSharedObjects.GPSFormatChanged += HandleGPSFormatChanged;
            CSharedObjects.GPSHeightChanged += HandleGPSHeightChanged;
        }

        /// <summary>
        /// In the designer the dictionary and shared events are not touched, so the control can be
        /// opened for editing. The texts are assigned before base.OnLoad runs.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            if (this.DesignMode)
            {
                return;
            }
            AssignMultilingualTexts();
            RegisterToEvents();
            base.OnLoad(e);
        }

        /// <summary>
        /// This hides the whole second header row together with the date and time in the first row.
        /// The logo and the rest of the first row remain.
        /// </summary>
        public bool DatasetHeaderVisible
        {
            // Write-only, so callers cannot read the current state back; one assignment sets
            // Visible on five controls at once.
            set
            {
                panelHeader02.Visible = value;
                labelDSHeaderTime.Visible = value;
                labelDSHeaderDate.Visible = value;
                labelDate.Visible = value;
                labelTime.Visible = value;
            }
        }

        private void HandleTimeFormatChanged(EventArgs e)
        {
            // Before any dataset has been shown there is nothing to reformat, so the handler does
            // nothing.
            if (m_DatasetToDisplay != null)
            {
                // Only the time label is rewritten, and the date keeps its old format until its
                // own event arrives.
                labelTime.Text = CValuesChartHelpers.CalcCorrectedDateTime(m_DatasetToDisplay).ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
            }
        }

        private void HandleDateFormatChanged(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                // Same pattern as the time handler, using DateFormat for the date label.
                labelDate.Text = CValuesChartHelpers.CalcCorrectedDateTime(m_DatasetToDisplay).ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
            }
        }

        private void HandleGPSFormatChanged(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                // The coordinates are refreshed only when the dataset has GPS, so the hidden
                // labels keep their empty text.
                if (m_DatasetToDisplay.DatasetHeader.HasGPS)
                {
                    labelLatitudeVal.Text = CSharedObjects.LatitudeValueToString(m_DatasetToDisplay.DatasetHeader.GPSLatitude, CApplicationSettings.GPSFormat);
                    labelLongitudeVal.Text = CSharedObjects.LongitudeValueToString(m_DatasetToDisplay.DatasetHeader.GPSLongitude, CApplicationSettings.GPSFormat);
                }
            }
        }

        private void HandleGPSHeightChanged(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                // Same rule as for the coordinates: without GPS the altitude label stays empty.
                if (m_DatasetToDisplay.DatasetHeader.HasGPS)
                {
                    // Visibility stays as DatasetToDisplayChanged left it, so an altitude marked
                    // invalid gets new text but is still hidden.
                    labelAltitudeVal.Text = (CSharedObjects.GPSAltitudeToString(m_DatasetToDisplay.DatasetHeader.GPSAltitude, CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude"));
                }
            }
        }

        /// <summary>
        /// Moves the focus to a hidden button so that focus-dependent
        /// text updates of the GUI elements take place.
        /// </summary>
        protected void GiveFocusToInvisibleButton()
        {
            // The button is 10 by 10 px with Visible false from the designer, so the user never
            // sees it.
            buttonInvisible.Select();
        }

        /// <summary>
        /// Clicks on the logo, the panels and the view itself all move focus to the hidden button.
        /// </summary>
        private void GiveFocus_Click(object sender, EventArgs e)
        {
            GiveFocusToInvisibleButton();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing)
            {
                CSharedObjects.TimeFormatChanged -= HandleTimeFormatChanged;
                CSharedObjects.DateFormatChanged -= HandleDateFormatChanged;
                CSharedObjects.GPSFormatChanged -= HandleGPSFormatChanged;
                CSharedObjects.GPSHeightChanged -= HandleGPSHeightChanged;
            }
            // base.Dispose runs last, after the unhooking, whatever the value of disposing.
            base.Dispose(disposing);
        }

        #region Vom Designren erstellter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.panelHeader01 = new Jalvanor.Forms.Controls.PanelWithBorders();
            this.buttonInvisible = new System.Windows.Forms.Button();
            this.labelTime = new System.Windows.Forms.Label();
            this.labelDate = new System.Windows.Forms.Label();
            this.labelDSHeaderDate = new System.Windows.Forms.Label();
            this.labelDSHeaderTime = new System.Windows.Forms.Label();
            this.panelHeader02 = new Jalvanor.Forms.Controls.PanelWithBorders();
            this.panelHeader06 = new System.Windows.Forms.Panel();
            this.labelAltitudeVal = new System.Windows.Forms.Label();
            this.labelLongitudeVal = new System.Windows.Forms.Label();
            this.labelLatitudeVal = new System.Windows.Forms.Label();
            this.labelLongitude = new System.Windows.Forms.Label();
            this.labelLatitude = new System.Windows.Forms.Label();
            this.labelDSHeaderLocation = new System.Windows.Forms.Label();
            this.panelHeader05 = new Jalvanor.Forms.Controls.PanelWithBorders();
            this.labelFreqVal = new System.Windows.Forms.Label();
            this.labelFreq = new System.Windows.Forms.Label();
            this.labelDSHeaderFreq = new System.Windows.Forms.Label();
            this.panelHeader04 = new Jalvanor.Forms.Controls.PanelWithBorders();
            this.labelSN2 = new System.Windows.Forms.Label();
            this.labelModel2 = new System.Windows.Forms.Label();
            this.labelProbeSN = new System.Windows.Forms.Label();
            this.labelProbeModel = new System.Windows.Forms.Label();
            this.labelDSHeaderProbe = new System.Windows.Forms.Label();
            this.panelHeaderRadman2 = new Jalvanor.Forms.Controls.PanelWithBorders();
            this.labelPartNumberValue = new System.Windows.Forms.Label();
            this.labelStandardValue = new System.Windows.Forms.Label();
            this.labelPartNumber = new System.Windows.Forms.Label();
            this.labelStandard = new System.Windows.Forms.Label();
            this.panelHeader03 = new Jalvanor.Forms.Controls.PanelWithBorders();
            this.labelSN1 = new System.Windows.Forms.Label();
            this.labelModel1 = new System.Windows.Forms.Label();
            this.labelDSHeaderDevice = new System.Windows.Forms.Label();
            this.labelDeviceSN = new System.Windows.Forms.Label();
            this.labelDeviceModel = new System.Windows.Forms.Label();
            this.labelMsgs = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.panelHeader01.SuspendLayout();
            this.panelHeader02.SuspendLayout();
            this.panelHeader06.SuspendLayout();
            this.panelHeader05.SuspendLayout();
            this.panelHeader04.SuspendLayout();
            this.panelHeaderRadman2.SuspendLayout();
            this.panelHeader03.SuspendLayout();
            this.SuspendLayout();
            // 
            // pictureBox1
            // 
            this.pictureBox1.Dock = System.Windows.Forms.DockStyle.Left;
            this.pictureBox1.Image = Jalvanor.Properties.Resources.JalvanorLogo;
            this.pictureBox1.Location = new System.Drawing.Point(10, 0);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(154, 65);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox1.TabIndex = 0;
            this.pictureBox1.TabStop = false;
            this.pictureBox1.Click += new System.EventHandler(this.GiveFocus_Click);
            // 
            // panelHeader01
            // 
            this.panelHeader01.BorderBottom = true;
            this.panelHeader01.BorderBottomLineColor = System.Drawing.Color.DarkGray;
            this.panelHeader01.BorderRight = false;
            this.panelHeader01.BorderRightLineColor = System.Drawing.Color.White;
            this.panelHeader01.BorderRightPadding = 0;
            this.panelHeader01.Controls.Add(this.buttonInvisible);
            this.panelHeader01.Controls.Add(this.labelTime);
            this.panelHeader01.Controls.Add(this.labelDate);
            this.panelHeader01.Controls.Add(this.labelDSHeaderDate);
            this.panelHeader01.Controls.Add(this.labelDSHeaderTime);
            this.panelHeader01.Controls.Add(this.pictureBox1);
            this.panelHeader01.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeader01.Location = new System.Drawing.Point(0, 0);
            this.panelHeader01.Name = "panelHeader01";
            this.panelHeader01.Padding = new System.Windows.Forms.Padding(10, 0, 0, 0);
            this.panelHeader01.Size = new System.Drawing.Size(790, 65);
            this.panelHeader01.TabIndex = 1;
            this.panelHeader01.Click += new System.EventHandler(this.GiveFocus_Click);
            // 
            // buttonInvisible
            // 
            this.buttonInvisible.BackColor = System.Drawing.Color.Red;
            this.buttonInvisible.Location = new System.Drawing.Point(453, 49);
            this.buttonInvisible.Name = "buttonInvisible";
            this.buttonInvisible.Size = new System.Drawing.Size(10, 10);
            this.buttonInvisible.TabIndex = 5;
            this.buttonInvisible.UseVisualStyleBackColor = false;
            this.buttonInvisible.Visible = false;
            // 
            // labelTime
            // 
            this.labelTime.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTime.Location = new System.Drawing.Point(549, 30);
            this.labelTime.Name = "labelTime";
            this.labelTime.Size = new System.Drawing.Size(119, 13);
            this.labelTime.TabIndex = 4;
            this.labelTime.Text = "labelTime";
            this.labelTime.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelDate
            // 
            this.labelDate.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDate.Location = new System.Drawing.Point(549, 17);
            this.labelDate.Name = "labelDate";
            this.labelDate.Size = new System.Drawing.Size(119, 13);
            this.labelDate.TabIndex = 3;
            this.labelDate.Text = "labelDate";
            this.labelDate.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelDSHeaderDate
            // 
            this.labelDSHeaderDate.AutoSize = true;
            this.labelDSHeaderDate.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSHeaderDate.Location = new System.Drawing.Point(483, 17);
            this.labelDSHeaderDate.Name = "labelDSHeaderDate";
            this.labelDSHeaderDate.Size = new System.Drawing.Size(119, 13);
            this.labelDSHeaderDate.TabIndex = 2;
            this.labelDSHeaderDate.Text = "labelDSHeaderDate";
            // 
            // labelDSHeaderTime
            // 
            this.labelDSHeaderTime.AutoSize = true;
            this.labelDSHeaderTime.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSHeaderTime.Location = new System.Drawing.Point(483, 30);
            this.labelDSHeaderTime.Name = "labelDSHeaderTime";
            this.labelDSHeaderTime.Size = new System.Drawing.Size(119, 13);
            this.labelDSHeaderTime.TabIndex = 1;
            this.labelDSHeaderTime.Text = "labelDSHeaderTime";
            // 
            // panelHeader02
            // 
            this.panelHeader02.BorderBottom = true;
            this.panelHeader02.BorderBottomLineColor = System.Drawing.Color.DarkGray;
            this.panelHeader02.BorderRight = false;
            this.panelHeader02.BorderRightLineColor = System.Drawing.Color.White;
            this.panelHeader02.BorderRightPadding = 0;
            this.panelHeader02.Controls.Add(this.panelHeader06);
            this.panelHeader02.Controls.Add(this.panelHeader05);
            this.panelHeader02.Controls.Add(this.panelHeader04);
            this.panelHeader02.Controls.Add(this.panelHeaderRadman2);
            this.panelHeader02.Controls.Add(this.panelHeader03);
            this.panelHeader02.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeader02.Location = new System.Drawing.Point(0, 65);
            this.panelHeader02.Name = "panelHeader02";
            this.panelHeader02.Size = new System.Drawing.Size(790, 61);
            this.panelHeader02.TabIndex = 2;
            // 
            // panelHeader06
            // 
            this.panelHeader06.Controls.Add(this.labelAltitudeVal);
            this.panelHeader06.Controls.Add(this.labelLongitudeVal);
            this.panelHeader06.Controls.Add(this.labelLatitudeVal);
            this.panelHeader06.Controls.Add(this.labelLongitude);
            this.panelHeader06.Controls.Add(this.labelLatitude);
            this.panelHeader06.Controls.Add(this.labelDSHeaderLocation);
            this.panelHeader06.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelHeader06.Location = new System.Drawing.Point(640, 0);
            this.panelHeader06.Name = "panelHeader06";
            this.panelHeader06.Size = new System.Drawing.Size(150, 61);
            this.panelHeader06.TabIndex = 3;
            this.panelHeader06.Click += new System.EventHandler(this.GiveFocus_Click);
            // 
            // labelAltitudeVal
            // 
            this.labelAltitudeVal.Location = new System.Drawing.Point(93, 3);
            this.labelAltitudeVal.Name = "labelAltitudeVal";
            this.labelAltitudeVal.Size = new System.Drawing.Size(95, 13);
            this.labelAltitudeVal.TabIndex = 9;
            this.labelAltitudeVal.Text = "labelAltitudeVal";
            this.labelAltitudeVal.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelLongitudeVal
            // 
            this.labelLongitudeVal.Location = new System.Drawing.Point(93, 38);
            this.labelLongitudeVal.Name = "labelLongitudeVal";
            this.labelLongitudeVal.Size = new System.Drawing.Size(95, 13);
            this.labelLongitudeVal.TabIndex = 8;
            this.labelLongitudeVal.Text = "labelLongitudeVal";
            this.labelLongitudeVal.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelLatitudeVal
            // 
            this.labelLatitudeVal.Location = new System.Drawing.Point(93, 23);
            this.labelLatitudeVal.Name = "labelLatitudeVal";
            this.labelLatitudeVal.Size = new System.Drawing.Size(95, 13);
            this.labelLatitudeVal.TabIndex = 7;
            this.labelLatitudeVal.Text = "labelLatitudeVal";
            this.labelLatitudeVal.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelLongitude
            // 
            this.labelLongitude.AutoSize = true;
            this.labelLongitude.Location = new System.Drawing.Point(3, 38);
            this.labelLongitude.Name = "labelLongitude";
            this.labelLongitude.Size = new System.Drawing.Size(76, 13);
            this.labelLongitude.TabIndex = 6;
            this.labelLongitude.Text = "labelLongitude";
            // 
            // labelLatitude
            // 
            this.labelLatitude.AutoSize = true;
            this.labelLatitude.Location = new System.Drawing.Point(3, 23);
            this.labelLatitude.Name = "labelLatitude";
            this.labelLatitude.Size = new System.Drawing.Size(67, 13);
            this.labelLatitude.TabIndex = 5;
            this.labelLatitude.Text = "labelLatitude";
            // 
            // labelDSHeaderLocation
            // 
            this.labelDSHeaderLocation.AutoSize = true;
            this.labelDSHeaderLocation.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSHeaderLocation.Location = new System.Drawing.Point(3, 3);
            this.labelDSHeaderLocation.Name = "labelDSHeaderLocation";
            this.labelDSHeaderLocation.Size = new System.Drawing.Size(141, 13);
            this.labelDSHeaderLocation.TabIndex = 4;
            this.labelDSHeaderLocation.Text = "labelDSHeaderLocation";
            // 
            // panelHeader05
            // 
            this.panelHeader05.BorderBottom = false;
            this.panelHeader05.BorderBottomLineColor = System.Drawing.Color.White;
            this.panelHeader05.BorderRight = true;
            this.panelHeader05.BorderRightLineColor = System.Drawing.Color.DarkGray;
            this.panelHeader05.BorderRightPadding = 7;
            this.panelHeader05.Controls.Add(this.labelFreqVal);
            this.panelHeader05.Controls.Add(this.labelFreq);
            this.panelHeader05.Controls.Add(this.labelDSHeaderFreq);
            this.panelHeader05.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelHeader05.Location = new System.Drawing.Point(480, 0);
            this.panelHeader05.Name = "panelHeader05";
            this.panelHeader05.Size = new System.Drawing.Size(160, 61);
            this.panelHeader05.TabIndex = 2;
            this.panelHeader05.Click += new System.EventHandler(this.GiveFocus_Click);
            // 
            // labelFreqVal
            // 
            this.labelFreqVal.AutoSize = true;
            this.labelFreqVal.Location = new System.Drawing.Point(59, 23);
            this.labelFreqVal.Name = "labelFreqVal";
            this.labelFreqVal.Size = new System.Drawing.Size(65, 13);
            this.labelFreqVal.TabIndex = 6;
            this.labelFreqVal.Text = "labelFreqVal";
            // 
            // labelFreq
            // 
            this.labelFreq.AutoSize = true;
            this.labelFreq.Location = new System.Drawing.Point(3, 23);
            this.labelFreq.Name = "labelFreq";
            this.labelFreq.Size = new System.Drawing.Size(50, 13);
            this.labelFreq.TabIndex = 4;
            this.labelFreq.Text = "labelFreq";
            // 
            // labelDSHeaderFreq
            // 
            this.labelDSHeaderFreq.AutoSize = true;
            this.labelDSHeaderFreq.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSHeaderFreq.Location = new System.Drawing.Point(3, 3);
            this.labelDSHeaderFreq.Name = "labelDSHeaderFreq";
            this.labelDSHeaderFreq.Size = new System.Drawing.Size(117, 13);
            this.labelDSHeaderFreq.TabIndex = 3;
            this.labelDSHeaderFreq.Text = "labelDSHeaderFreq";
            // 
            // panelHeader04
            // 
            this.panelHeader04.BorderBottom = false;
            this.panelHeader04.BorderBottomLineColor = System.Drawing.Color.White;
            this.panelHeader04.BorderRight = true;
            this.panelHeader04.BorderRightLineColor = System.Drawing.Color.DarkGray;
            this.panelHeader04.BorderRightPadding = 7;
            this.panelHeader04.Controls.Add(this.labelSN2);
            this.panelHeader04.Controls.Add(this.labelModel2);
            this.panelHeader04.Controls.Add(this.labelProbeSN);
            this.panelHeader04.Controls.Add(this.labelProbeModel);
            this.panelHeader04.Controls.Add(this.labelDSHeaderProbe);
            this.panelHeader04.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelHeader04.Location = new System.Drawing.Point(320, 0);
            this.panelHeader04.Name = "panelHeader04";
            this.panelHeader04.Size = new System.Drawing.Size(160, 61);
            this.panelHeader04.TabIndex = 1;
            this.panelHeader04.Click += new System.EventHandler(this.GiveFocus_Click);
            // 
            // labelSN2
            // 
            this.labelSN2.AutoSize = true;
            this.labelSN2.Location = new System.Drawing.Point(92, 38);
            this.labelSN2.Name = "labelSN2";
            this.labelSN2.Size = new System.Drawing.Size(50, 13);
            this.labelSN2.TabIndex = 7;
            this.labelSN2.Text = "labelSN2";
            // 
            // labelModel2
            // 
            this.labelModel2.AutoSize = true;
            this.labelModel2.Location = new System.Drawing.Point(93, 23);
            this.labelModel2.Name = "labelModel2";
            this.labelModel2.Size = new System.Drawing.Size(64, 13);
            this.labelModel2.TabIndex = 6;
            this.labelModel2.Text = "labelModel2";
            // 
            // labelProbeSN
            // 
            this.labelProbeSN.AutoSize = true;
            this.labelProbeSN.Location = new System.Drawing.Point(3, 38);
            this.labelProbeSN.Name = "labelProbeSN";
            this.labelProbeSN.Size = new System.Drawing.Size(72, 13);
            this.labelProbeSN.TabIndex = 5;
            this.labelProbeSN.Text = "labelProbeSN";
            // 
            // labelProbeModel
            // 
            this.labelProbeModel.AutoSize = true;
            this.labelProbeModel.Location = new System.Drawing.Point(3, 23);
            this.labelProbeModel.Name = "labelProbeModel";
            this.labelProbeModel.Size = new System.Drawing.Size(86, 13);
            this.labelProbeModel.TabIndex = 4;
            this.labelProbeModel.Text = "labelProbeModel";
            // 
            // labelDSHeaderProbe
            // 
            this.labelDSHeaderProbe.AutoSize = true;
            this.labelDSHeaderProbe.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSHeaderProbe.Location = new System.Drawing.Point(3, 3);
            this.labelDSHeaderProbe.Name = "labelDSHeaderProbe";
            this.labelDSHeaderProbe.Size = new System.Drawing.Size(125, 13);
            this.labelDSHeaderProbe.TabIndex = 3;
            this.labelDSHeaderProbe.Text = "labelDSHeaderProbe";
            // 
            // panelHeaderRadman2
            // 
            this.panelHeaderRadman2.BorderBottom = false;
            this.panelHeaderRadman2.BorderBottomLineColor = System.Drawing.Color.White;
            this.panelHeaderRadman2.BorderRight = true;
            this.panelHeaderRadman2.BorderRightLineColor = System.Drawing.Color.DarkGray;
            this.panelHeaderRadman2.BorderRightPadding = 7;
            this.panelHeaderRadman2.Controls.Add(this.labelPartNumberValue);
            this.panelHeaderRadman2.Controls.Add(this.labelStandardValue);
            this.panelHeaderRadman2.Controls.Add(this.labelPartNumber);
            this.panelHeaderRadman2.Controls.Add(this.labelStandard);
            this.panelHeaderRadman2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelHeaderRadman2.Location = new System.Drawing.Point(160, 0);
            this.panelHeaderRadman2.Name = "panelHeaderRadman2";
            this.panelHeaderRadman2.Size = new System.Drawing.Size(160, 61);
            this.panelHeaderRadman2.TabIndex = 8;
            // 
            // labelPartNumberValue
            // 
            this.labelPartNumberValue.AutoSize = true;
            this.labelPartNumberValue.Location = new System.Drawing.Point(93, 38);
            this.labelPartNumberValue.Name = "labelPartNumberValue";
            this.labelPartNumberValue.Size = new System.Drawing.Size(112, 13);
            this.labelPartNumberValue.TabIndex = 7;
            this.labelPartNumberValue.Text = "labelPartNumberValue";
            // 
            // labelStandardValue
            // 
            this.labelStandardValue.AutoSize = true;
            this.labelStandardValue.Location = new System.Drawing.Point(93, 23);
            this.labelStandardValue.Name = "labelStandardValue";
            this.labelStandardValue.Size = new System.Drawing.Size(99, 13);
            this.labelStandardValue.TabIndex = 6;
            this.labelStandardValue.Text = "labelStandardValue";
            // 
            // labelPartNumber
            // 
            this.labelPartNumber.AutoSize = true;
            this.labelPartNumber.Location = new System.Drawing.Point(3, 38);
            this.labelPartNumber.Name = "labelPartNumber";
            this.labelPartNumber.Size = new System.Drawing.Size(85, 13);
            this.labelPartNumber.TabIndex = 5;
            this.labelPartNumber.Text = "labelPartNumber";
            // 
            // labelStandard
            // 
            this.labelStandard.AutoSize = true;
            this.labelStandard.Location = new System.Drawing.Point(3, 23);
            this.labelStandard.Name = "labelStandard";
            this.labelStandard.Size = new System.Drawing.Size(72, 13);
            this.labelStandard.TabIndex = 4;
            this.labelStandard.Text = "labelStandard";
            // 
            // panelHeader03
            // 
            this.panelHeader03.BorderBottom = false;
            this.panelHeader03.BorderBottomLineColor = System.Drawing.Color.White;
            this.panelHeader03.BorderRight = true;
            this.panelHeader03.BorderRightLineColor = System.Drawing.Color.DarkGray;
            this.panelHeader03.BorderRightPadding = 7;
            this.panelHeader03.Controls.Add(this.labelSN1);
            this.panelHeader03.Controls.Add(this.labelModel1);
            this.panelHeader03.Controls.Add(this.labelDSHeaderDevice);
            this.panelHeader03.Controls.Add(this.labelDeviceSN);
            this.panelHeader03.Controls.Add(this.labelDeviceModel);
            this.panelHeader03.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelHeader03.Location = new System.Drawing.Point(0, 0);
            this.panelHeader03.Name = "panelHeader03";
            this.panelHeader03.Size = new System.Drawing.Size(160, 61);
            this.panelHeader03.TabIndex = 0;
            this.panelHeader03.Click += new System.EventHandler(this.GiveFocus_Click);
            // 
            // labelSN1
            // 
            this.labelSN1.AutoSize = true;
            this.labelSN1.Location = new System.Drawing.Point(93, 38);
            this.labelSN1.Name = "labelSN1";
            this.labelSN1.Size = new System.Drawing.Size(50, 13);
            this.labelSN1.TabIndex = 4;
            this.labelSN1.Text = "labelSN1";
            // 
            // labelModel1
            // 
            this.labelModel1.AutoSize = true;
            this.labelModel1.Location = new System.Drawing.Point(93, 23);
            this.labelModel1.Name = "labelModel1";
            this.labelModel1.Size = new System.Drawing.Size(64, 13);
            this.labelModel1.TabIndex = 3;
            this.labelModel1.Text = "labelModel1";
            // 
            // labelDSHeaderDevice
            // 
            this.labelDSHeaderDevice.AutoSize = true;
            this.labelDSHeaderDevice.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSHeaderDevice.Location = new System.Drawing.Point(3, 3);
            this.labelDSHeaderDevice.Name = "labelDSHeaderDevice";
            this.labelDSHeaderDevice.Size = new System.Drawing.Size(132, 13);
            this.labelDSHeaderDevice.TabIndex = 2;
            this.labelDSHeaderDevice.Text = "labelDSHeaderDevice";
            // 
            // labelDeviceSN
            // 
            this.labelDeviceSN.AutoSize = true;
            this.labelDeviceSN.Location = new System.Drawing.Point(3, 38);
            this.labelDeviceSN.Name = "labelDeviceSN";
            this.labelDeviceSN.Size = new System.Drawing.Size(78, 13);
            this.labelDeviceSN.TabIndex = 1;
            this.labelDeviceSN.Text = "labelDeviceSN";
            // 
            // labelDeviceModel
            // 
            this.labelDeviceModel.AutoSize = true;
            this.labelDeviceModel.Location = new System.Drawing.Point(3, 23);
            this.labelDeviceModel.Name = "labelDeviceModel";
            this.labelDeviceModel.Size = new System.Drawing.Size(92, 13);
            this.labelDeviceModel.TabIndex = 0;
            this.labelDeviceModel.Text = "labelDeviceModel";
            // 
            // labelMsgs
            // 
            this.labelMsgs.AutoSize = true;
            this.labelMsgs.Location = new System.Drawing.Point(25, 485);
            this.labelMsgs.Name = "labelMsgs";
            this.labelMsgs.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
            this.labelMsgs.Size = new System.Drawing.Size(64, 23);
            this.labelMsgs.TabIndex = 3;
            this.labelMsgs.Text = "labelMsgs";
            // 
            // TaskViewDatasetBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.labelMsgs);
            this.Controls.Add(this.panelHeader02);
            this.Controls.Add(this.panelHeader01);
            this.Name = "TaskViewDatasetBase";
            this.Click += new System.EventHandler(this.GiveFocus_Click);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.panelHeader01.ResumeLayout(false);
            this.panelHeader01.PerformLayout();
            this.panelHeader02.ResumeLayout(false);
            this.panelHeader06.ResumeLayout(false);
            this.panelHeader06.PerformLayout();
            this.panelHeader05.ResumeLayout(false);
            this.panelHeader05.PerformLayout();
            this.panelHeader04.ResumeLayout(false);
            this.panelHeader04.PerformLayout();
            this.panelHeaderRadman2.ResumeLayout(false);
            this.panelHeaderRadman2.PerformLayout();
            this.panelHeader03.ResumeLayout(false);
            this.panelHeader03.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// Write-only access for derived views to the message line docked under the header.
        /// </summary>
        protected string LabelMsgsText
        {
            set { this.labelMsgs.Text = value; }
        }

        protected bool LabelMsgsVisible
        {
            // Only Visible changes and the text is kept, so showing the line again brings back the
            // last message.
            set { this.labelMsgs.Visible = value; }
        }

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.PictureBox pictureBox1;
        private PanelWithBorders panelHeader01;
        private PanelWithBorders panelHeader02;
        private System.Windows.Forms.Label labelMsgs;
        /// <summary>
        /// Device panel; its two caption widths set the value column that AssignMultilingualTexts
        /// applies to every aligned panel.
        /// </summary>
        private PanelWithBorders panelHeader03;
        private System.Windows.Forms.Label labelDeviceSN;
        private System.Windows.Forms.Label labelDeviceModel;
        private System.Windows.Forms.Label labelDSHeaderDevice;
        private PanelWithBorders panelHeader04;
        private System.Windows.Forms.Label labelDSHeaderProbe;
        private System.Windows.Forms.Label labelProbeSN;
        private System.Windows.Forms.Label labelProbeModel;
        private PanelWithBorders panelHeader05;
        private System.Windows.Forms.Label labelFreq;
        private System.Windows.Forms.Label labelDSHeaderFreq;
        /// <summary>
        /// A plain Panel docked Fill, so it takes the width left over after the four left-docked
        /// panels.
        /// </summary>
        private System.Windows.Forms.Panel panelHeader06;
        private System.Windows.Forms.Label labelDSHeaderLocation;
        private System.Windows.Forms.Label labelDSHeaderTime;
        private System.Windows.Forms.Label labelDSHeaderDate;
        private System.Windows.Forms.Label labelDate;
        private System.Windows.Forms.Label labelTime;
        private System.Windows.Forms.Label labelModel2;
        private System.Windows.Forms.Label labelSN1;
        private System.Windows.Forms.Label labelModel1;
        private System.Windows.Forms.Label labelSN2;
        private System.Windows.Forms.Label labelFreqVal;
        /// <summary>
        /// Focus target for GiveFocusToInvisibleButton, reached through clicks on the logo, the
        /// panels and the view.
        /// </summary>
        private System.Windows.Forms.Button buttonInvisible;
        private System.Windows.Forms.Label labelLongitude;
        private System.Windows.Forms.Label labelLatitude;
        private System.Windows.Forms.Label labelLongitudeVal;
        private System.Windows.Forms.Label labelLatitudeVal;
        private System.Windows.Forms.Label labelAltitudeVal;

        /// <summary>
        /// Shown by the constructor in place of panelHeader04; it holds the standard and part
        /// number values.
        /// </summary>
        private PanelWithBorders panelHeaderRadman2;
        private System.Windows.Forms.Label labelPartNumberValue; 
        private System.Windows.Forms.Label labelStandardValue;
        private System.Windows.Forms.Label labelPartNumber;
        private System.Windows.Forms.Label labelStandard;
        

    }
}
