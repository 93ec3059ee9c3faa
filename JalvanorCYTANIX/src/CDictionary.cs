/*
 * Keeps the application's display texts in two static string-to-string tables and hands them out
 * by key. CreateDefaultDictionary fills the built-in table in one long pass. Part way through, it
 * calls CreateDefaultDictionaryLiveMeas to add a second batch to the same instance. Lookups check
 * VariableDictionary first and then the built-in table; a key found in neither is written to the
 * trace output and answered with a fixed placeholder. Both tables are public static fields, so
 * every caller in the process shares them, and nothing in this class fills VariableDictionary.
 * Tokens such as $01$ stay in the stored texts as they are, because no method here replaces them.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Constants.NBM;

namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// Static holder for the UI and message texts: a built-in English table plus a user-supplied
    /// table that takes precedence at lookup. The override table starts empty; GetDictionaryEntry
    /// and ContainsKey need CreateDefaultDictionary to have run.
    /// </summary>
    public static class CDictionary
    {
        /// <summary>
        /// Built by CreateDefaultDictionary; keys are either enum member names from teNBM or plain
        /// string keys, and both kinds share one key space.
        /// </summary>
        public static Dictionary<string, string> DefaultDictionary;
        /// <summary>
        /// Overrides looked up before the defaults. It starts empty.
        /// </summary>
        public static Dictionary<string, string> VariableDictionary = new Dictionary<string, string>();


        /// <summary>
        /// Builds the default table from scratch on every call, replacing any earlier instance.
        /// Dictionary.Add throws ArgumentException on a repeated key, so a new entry whose key
        /// matches an existing one, whether a string literal or an enum name, makes the whole build
        /// fail at startup. Check for collisions before adding keys.
        /// </summary>
        public static void CreateDefaultDictionary()
        {
            // The field is assigned before any Add runs. If a later Add throws, DefaultDictionary
            // is left holding a partly filled new table, and the earlier complete one is gone. A
            // second call also drops anything added to the old instance from outside this method.
            // Code that kept a reference to the old instance goes on reading the old one.
            DefaultDictionary = new Dictionary<string, string>();

            // Enum-keyed entries use the member name as the key, so renaming a teNBM member
            // changes the key. Any user table that translates the old name then stops matching and
            // the default text is shown instead.
            DefaultDictionary.Add(teNBM.OK.ToString(), "OK");
            // The same display text may appear under several keys; "Normal" is stored here and
            // again under ALARM_NORMAL. Only keys have to be distinct, so repeated values never
            // make Add throw.
            DefaultDictionary.Add(teNBM.NOR.ToString(), "Normal");
            // The key and the value can be the same string, as here, where both are "XYZ". Add
            // only checks the key.
            DefaultDictionary.Add(teNBM.XYZ.ToString(), "XYZ");
            // The shown text need not look like the member name. Here the key is "HRM" and the
            // text is "History", so a caller has to hold the enum member, not the text, to look it
            // up.
            DefaultDictionary.Add(teNBM.HRM.ToString(), "History");
            DefaultDictionary.Add(teNBM.MON.ToString(), "Monitor");
            // A value may use an abbreviation, as "Spatial Avg" does. Only the key is checked, so
            // any text can be stored.
            DefaultDictionary.Add(teNBM.SPA.ToString(), "Spatial Avg");
            DefaultDictionary.Add(teNBM.CON.ToString(), "Conditional");
            DefaultDictionary.Add(teNBM.TIM.ToString(), "Timer");
            // Literal key, not taken from teNBM; it must not equal the name of any enum member
            // added in this method or Add throws.
            DefaultDictionary.Add("CORRUPT", "corrupt");
            // The default Dictionary comparer is ordinal and case-sensitive. The enum key "OFF"
            // added by the next line is therefore a different key from a literal such as "Off" or
            // "LimitValueIndicationOff", and both can be added without a clash.
            DefaultDictionary.Add(teNBM.ON.ToString(), "On");
            DefaultDictionary.Add(teNBM.OFF.ToString(), "Off");
            // The enum names FixedNotation and EngineeringNotation become the keys as written, in
            // mixed case. A lookup by "FIXEDNOTATION" would miss and return the placeholder.
            DefaultDictionary.Add(teNBM.FixedNotation.ToString(), "Fixed Notation");
            DefaultDictionary.Add(teNBM.EngineeringNotation.ToString(), "Engineering Notation");
            // The display text differs from the key, so callers must look up the enum name, not
            // the text.
            DefaultDictionary.Add(teNBM.Vm_Am.ToString(), "V/m and A/m"); 
            // "SELECTED" is an enum-derived key, while other entries in this file spell their keys
            // by hand. Both kinds go into the same table, so the two must not produce the same
            // string.
            DefaultDictionary.Add(teNBM.SELECTED.ToString(), "Selected");
            // ACT, AVG, MAX_HOLD and MAX_AVG each give their own exact member name as the key. For
            // example, "MAX_AVG" differs from the later "MAX" and "MaxAvgMin" keys, so all of them
            // coexist.
            DefaultDictionary.Add(teNBM.ACT.ToString(), "Actual");
            DefaultDictionary.Add(teNBM.AVG.ToString(), "Average");
            DefaultDictionary.Add(teNBM.MAX_HOLD.ToString(), "Max Hold");
            DefaultDictionary.Add(teNBM.MAX_AVG.ToString(), "Max Avg");
            // Enum.ToString returns one member's name for a value. If two teNBM members shared an
            // underlying number, both Add calls could produce the same name and the second would
            // throw. Each member used in this method therefore needs its own value.
            DefaultDictionary.Add(teNBM.Maximum.ToString(), "Maximum");
            DefaultDictionary.Add(teNBM.Minimum.ToString(), "Minimum");
            // The key is "IntervalAVG", mixed case as declared in teNBM. The text adds a space
            // that the key does not have.
            DefaultDictionary.Add(teNBM.IntervalAVG.ToString(), "Interval AVG");
            // The text holds commas and spaces while the key is "MaxAvgMin". The stored value is
            // free text.
            DefaultDictionary.Add(teNBM.MaxAvgMin.ToString(), "Max, Avg, Min"); 
            DefaultDictionary.Add(teNBM.E.ToString(), "E-Field");
            DefaultDictionary.Add(teNBM.H.ToString(), "H-Field");
            DefaultDictionary.Add(teNBM.S.ToString(), "S-Field");
            // FACTORY and USER become upper-case keys. Because matching is ordinal, they do not
            // meet any mixed-case literal keys in this file.
            DefaultDictionary.Add(teNBM.FACTORY.ToString(), "Factory");
            DefaultDictionary.Add(teNBM.USER.ToString(), "User");
            // "EXPOSURE" and "OVERLOAD" are keys here. The text shown is only the capitalised
            // word.
            DefaultDictionary.Add(teNBM.EXPOSURE.ToString(), "Exposure");
            DefaultDictionary.Add(teNBM.OVERLOAD.ToString(), "Overload");
            // The key "MAX" is distinct from "Maximum" added above. Its text "Max" is shorter than
            // the "Maximum" text, so the two members show different labels.
            DefaultDictionary.Add(teNBM.MAX.ToString(), "Max");
            DefaultDictionary.Add(teNBM.MIN.ToString(), "Min");
            // In this group of eight, the stored text is the same as the key. A user table entry
            // is the way to show something else without editing this method.
            DefaultDictionary.Add(teNBM.OvlE.ToString(), "OvlE");
            DefaultDictionary.Add(teNBM.MaxE.ToString(), "MaxE");
            DefaultDictionary.Add(teNBM.AvgE.ToString(), "AvgE");
            DefaultDictionary.Add(teNBM.MinE.ToString(), "MinE");
            DefaultDictionary.Add(teNBM.OvlH.ToString(), "OvlH");
            DefaultDictionary.Add(teNBM.MaxH.ToString(), "MaxH");
            DefaultDictionary.Add(teNBM.AvgH.ToString(), "AvgH");
            DefaultDictionary.Add(teNBM.MinH.ToString(), "MinH"); 
            // The key is the enum name, so it does not clash with the literal keys "Yes" and "No"
            // added further down; only exact, case-sensitive matches collide.
            DefaultDictionary.Add(teNBM.AlarmMode_NONE.ToString(), "NONE");
            // The four AlarmMode_ entries store upper-case texts, unlike most values in the table.
            // An override can change the casing that is shown.
            DefaultDictionary.Add(teNBM.AlarmMode_AUDIO.ToString(), "AUDIO");
            DefaultDictionary.Add(teNBM.AlarmMode_VIBE.ToString(), "VIBE");
            DefaultDictionary.Add(teNBM.AlarmMode_BOTH.ToString(), "BOTH");
            // The text "Normal" repeats the NOR entry, but the keys "ALARM_NORMAL" and "NOR" are
            // different. An override of one does not change the other.
            DefaultDictionary.Add(teNBM.ALARM_NORMAL.ToString(), "Normal");
            DefaultDictionary.Add(teNBM.ALARM_SHAPED.ToString(), "Shaped");
            DefaultDictionary.Add(teNBM.SPHERICAL.ToString(), "Spherical");
            // "PEAK" is an enum key. The later "buttonHighestPeak" and "ColumnDSValuesHighestPeak"
            // are literal keys, so they are separate entries.
            DefaultDictionary.Add(teNBM.PEAK.ToString(), "Peak");


            // Connection error texts. Each of the "Unable to maintain connection" messages is a
            // complete multi-line message; "\n" produces the line breaks in the message box.
            DefaultDictionary.Add("CommPortInUse", "Selected COM port is already in use by another application.");
            // Each of these connection texts is a single value containing "\n". The line break is
            // part of the stored string, not added at lookup.
            DefaultDictionary.Add("CommPortError", "COM port error.\nUnable to maintain connection.");
            DefaultDictionary.Add("CommReadTimeout", "Device doesn't respond to last command.\nUnable to maintain connection.");
            DefaultDictionary.Add("CommParseError", "Device didn't respond to last command in the expected format.\nUnable to maintain connection.");
            // The key ends in digits as written. The lookup must pass the same characters exactly.
            DefaultDictionary.Add("CommBattery412", "Device isn't in REMOTE mode anymore.\nUnable to maintain connection.");
            // The trailing space is intended; callers append the value directly after this label.
            DefaultDictionary.Add("Battery", "Battery: ");


            //Report
            DefaultDictionary.Add("PrintReportTitle", "Test Report");
            // The value is the bare word "Page" with no placeholder token. This class adds no
            // number to it.
            DefaultDictionary.Add("PrintReportPage", "Page");


            //Dataset
            DefaultDictionary.Add("labelMsgsConnecting", "Establishing the connection, please wait ...");
            // The angle brackets are literal characters in the text. The word inside repeats the
            // buttonItemConnect text, so if a user table overrides one, the other can be
            // overridden to match.
            DefaultDictionary.Add("labelMsgsDisconnected", "Please connect the device and press <Connect>.");
            // These labelMsgs texts are plain sentences with no tokens. GetDictionaryEntry returns
            // them unchanged.
            DefaultDictionary.Add("labelMsgsNoDataset", "No data selected for viewing.");
            DefaultDictionary.Add("labelMsgsNoGraphic", "Dataset can't be displayed as a graph.");
            DefaultDictionary.Add("labelDSHeaderDate", "Date");
            DefaultDictionary.Add("labelDSHeaderTime", "Time");
            DefaultDictionary.Add("labelDSHeaderDevice", "Personal Monitor");
            // Labels in this group carry their own trailing colon where one is wanted; "Probe" and
            // "Coordinates" have none. Nothing is added to a value at lookup.
            DefaultDictionary.Add("labelDSHeaderModel", "Model:");
            DefaultDictionary.Add("labelDSHeaderSN", "S/N:");
            DefaultDictionary.Add("labelDSHeaderProbe", "Probe");
            // Two keys hold frequency labels with different wording: "Correction Frequency" here
            // and "Frequency" on the next line. Each is looked up on its own.
            DefaultDictionary.Add("labelDSHeaderFreqCorr", "Correction Frequency");
            DefaultDictionary.Add("labelDSHeaderFreqStnd", "Frequency");
            DefaultDictionary.Add("labelDSHeaderFreq", "Freq:");
            DefaultDictionary.Add("labelDSHeaderLocation", "Coordinates");
            DefaultDictionary.Add("labelDSHeaderLatitude", "Latitude:");
            DefaultDictionary.Add("labelDSHeaderLongitude", "Longitude:");
            // The leading space is intended, so the text can be appended straight after a
            // coordinate.
            DefaultDictionary.Add("labelDSHeaderAltitude", " alt");
            // The same text "Calibration Due Date" is stored under several keys in this file. Each
            // is a separate entry and is overridden separately.
            DefaultDictionary.Add("labelDSHeaderCalDueDate", "Calibration Due Date");
            
        
           //Standard
            DefaultDictionary.Add("labelStandard", "Standard");
            // The colon and slash in "P/N:" are part of the stored text.
            DefaultDictionary.Add("labelPartNumber", "P/N:");

            
            // The key "buttonOK" is distinct from the key "OK" added first from teNBM. A literal
            // key of just "OK" here would make Add throw.
            DefaultDictionary.Add("buttonOK", "OK");
            DefaultDictionary.Add("buttonCancel", "Cancel");
            DefaultDictionary.Add("buttonYes", "Yes");
            DefaultDictionary.Add("buttonNo", "No");
            // Button texts form their own key group. The texts are short words that can repeat
            // elsewhere under other keys, such as "Close" under buttonWSBmpDownloadClose.
            DefaultDictionary.Add("buttonClose", "Close");
            // The three dots are part of the stored text, as in "New..." and "Open..." below.
            DefaultDictionary.Add("buttonBrowse", "Browse...");

            //MainForm
            DefaultDictionary.Add("MainFormTitle", "RadMan 2-TS");
            // The ampersand is stored in the value. GetDictionaryEntry returns it as it is, so a
            // replacement text keeps or drops it as its author chooses.
            DefaultDictionary.Add("buttonItemFile", "&File");
            DefaultDictionary.Add("buttonItemFileToolTip", "File Menu");
            // "New..." and "Open..." keep three literal dots. The tooltip key on the line before
            // stores separate text for the same menu.
            DefaultDictionary.Add("buttonItemFileNew", "New...");
            DefaultDictionary.Add("buttonItemFileOpen", "Open...");
            DefaultDictionary.Add("buttonItemFileZipExport", "Export Database (zip)");
            DefaultDictionary.Add("buttonItemFileZipImport", "Import Database (zip)");
            DefaultDictionary.Add("buttonItemFilePrinterSettings", "Printer Settings...");
            DefaultDictionary.Add("buttonItemFileExit", "Exit");
            
            // This entry sits in the MainForm group but is not part of the file menu keys above.
            DefaultDictionary.Add("buttonItemRestore", "Restore Window Positions");
            // The dialog title and the filter are separate keys. The filter value on the next line
            // must keep its "|" structure, while this title is plain text.
            DefaultDictionary.Add("SFDNewDatabase", "New Database");
            // Value in the FileDialog.Filter format "description|pattern"; the number of "|"
            // separators must stay even, or setting the Filter property throws.
            DefaultDictionary.Add("SFDDatabaseFilter", "Database Files (*.rmd)|*.rmd");
            DefaultDictionary.Add("OFDOpenDatabase", "Open Database");
            // Two filter pairs, four segments; a translation has to keep all the "|" separators
            // and the patterns.
            DefaultDictionary.Add("OFDDatabaseFilter", "Database Files (*.rmd)|*.rmd|All Files (*.*)|*.*");
            // The value has both single and double "\n", which gives a blank line before the last
            // sentence. Its angle-bracketed words repeat the buttonYes and buttonNo texts.
            DefaultDictionary.Add("YouMustHaveDatabase", "There is no database opened!\nTo continue you need to\nopen an existing database or to create a new one.\n\nTo create a new database click on <Yes> otherwise <No>.");
            DefaultDictionary.Add("FileNotValidText", "Can not open file. Unexpected format.");
            // The value holds one "\n", so the stored message has two lines.
            DefaultDictionary.Add("NoDeviceFound", "No device found.\nPlease check the connection.");
            DefaultDictionary.Add("DSArchiveInUseText", "Dataset archive is already in use.");
            
            // The title is a fixed string with no token. The program name inside it is not
            // inserted at lookup.
            DefaultDictionary.Add("AboutBoxTitle", "About RadMan 2-TS");

            // Device and probe calibration warnings are separate keys, so each can be overridden
            // on its own.
            DefaultDictionary.Add("CalWarningTextDevice", "The meter should be calibrated.");
            DefaultDictionary.Add("CalWarningTextProbe", "The probe should be calibrated.");

            // $01$ and $02$ are placeholders the caller replaces with the device and PC clock
            // values; translations must keep both tokens.
            DefaultDictionary.Add("TimeCorrectionQuestion", "Device Clock: $01$\nPC Clock: $02$\nDo you want to update the device clock?");

            // The dock window and dock container keys come in pairs with the same texts. A user
            // table has to override both keys of a pair to keep them matching.
            DefaultDictionary.Add("dockwindowIndex", "Index");
            DefaultDictionary.Add("dockContainerItemIndex", "Index");
            DefaultDictionary.Add("dockwindowViewOptions", "View Options");
            DefaultDictionary.Add("dockContainerItemViewOptions", "View Options");
            DefaultDictionary.Add("dockwindowMeasParams", "Measurement Parameters");
            DefaultDictionary.Add("dockContainerItemMeasParams", "Measurement Parameters");


            // The TVC captions are plain single words or short phrases with no tokens.
            DefaultDictionary.Add("TVCDatabaseCaption", "Database");
            DefaultDictionary.Add("TVCDataloggerCaption", "Device Memory");
            DefaultDictionary.Add("TVCMeasCaption", "Measurement");
            DefaultDictionary.Add("TVCExtrasCaption", "Extras");
            DefaultDictionary.Add("TVCConfigCaption", "Configuration");

            DefaultDictionary.Add("ribbonBarDataset", "Dataset");
            DefaultDictionary.Add("buttonItemExportCSV", "Export CSV");
            // The same text is stored again under labelWSZipExportFinished. The two keys are
            // overridden independently.
            DefaultDictionary.Add("DatasetsExportedText", "Datasets successfully exported.");
            DefaultDictionary.Add("buttonItemOpenInExcel", "Open in Excel");
            DefaultDictionary.Add("buttonItemDelete", "Delete");
            DefaultDictionary.Add("buttonItemSaveToDB", "Save in Database");
            // The text "Delete All" also appears under buttonWSDelAllDevMem. The two are separate
            // entries.
            DefaultDictionary.Add("buttonItemDelAllDevMem", "Delete All");
            DefaultDictionary.Add("SelectedDSsQuestion", "Selected Datasets!\nDo you really want to exit the task?");
            // The slashes with spaces are part of the text, and the "\n" splits it into two lines.
            DefaultDictionary.Add("DeselectDSQuestion", "Dataset with added comment / address / image!\nDeselect anyway?");
            DefaultDictionary.Add("CorruptDatasetsText", "There are corrupt datasets in the device memory.");

            // The value holds a "\n" between its two sentences.
            DefaultDictionary.Add("PrintReportPaperSize", "Check printer settings\nOnly A4 or US Letter are supported.");

            DefaultDictionary.Add("ribbonBarSnapshot", "Main Window");
            DefaultDictionary.Add("buttonItemCopyScreen", "Copy to Clipboard");
            DefaultDictionary.Add("buttonItemPrintScreen", "Print");
            DefaultDictionary.Add("ribbonBarCommunication", "Communication");
            DefaultDictionary.Add("buttonItemConnect", "Connect");
            DefaultDictionary.Add("buttonItemDisconnect", "Disconnect");

            DefaultDictionary.Add("ribbonBarSet", "Settings");
            DefaultDictionary.Add("labelItemLang", "Language");
            DefaultDictionary.Add("buttonItemPreferences", "Preferences");
            // The value is a plain sentence. This class does nothing to change the language; it
            // only serves text.
            DefaultDictionary.Add("ChangeLngAfterRestart", "Selected language available after program restart.");
            DefaultDictionary.Add("ribbonBarClock", "Clock");
            // "ribbonBarClock" and "buttonItemClock" are two keys with different texts: "Clock"
            // and "Set Clock".
            DefaultDictionary.Add("buttonItemClock", "Set Clock");

            DefaultDictionary.Add("ribbonBarTransfer", "Device Data");
            DefaultDictionary.Add("buttonItemReadFromDevice", "Read");
            // The key says Send while the text says "Overwrite". Callers look it up by the key, so
            // the text can be changed without touching the key.
            DefaultDictionary.Add("buttonItemSendToDevice", "Overwrite");
            DefaultDictionary.Add("buttonItemSave", "Save File");
            DefaultDictionary.Add("buttonItemOpen", "Open File");

            DefaultDictionary.Add("ribbonBarUpdate", "Update");
            DefaultDictionary.Add("buttonItemNBMInternet", "Check for Updates");
            DefaultDictionary.Add("buttonItemFWUpdate", "Firmware Update");
            // The texts in this group are shown as given. "Check for Updates" is stored under a
            // key that has nothing to do with the text.
            DefaultDictionary.Add("buttonItemUnlockOptions", "Enable Options");
            DefaultDictionary.Add("buttonItemBmpDownload", "Copy Device Display");

            DefaultDictionary.Add("buttonItemInfo", "Info");

            DefaultDictionary.Add("ribbonBarReport", "Report");
            DefaultDictionary.Add("buttonItemPrintPreviewReport", "Print Preview");
            DefaultDictionary.Add("buttonItemPrintReport", "Print Report");
            

            // Each on-screen caption has a ReportCaption sibling. The texts can differ, as
            // "Values" and "Measured Values" do, or be the same, as the two Graph captions are.
            DefaultDictionary.Add("TVValuesCaption", "Values");
            DefaultDictionary.Add("TVValuesReportCaption", "Measured Values");
            DefaultDictionary.Add("TVGeneralCaption", "General");
            DefaultDictionary.Add("TVGeneralReportCaption", "Parameters");
            DefaultDictionary.Add("TVInfoCaption", "Info");
            DefaultDictionary.Add("TVInfoReportCaption", "Instrument");
            // This report caption has no on-screen sibling in this group. An on-screen lookup of
            // "TVPicturesCaption" would find no entry and return the placeholder.
            DefaultDictionary.Add("TVPicturesReportCaption", "Images");
            DefaultDictionary.Add("TVChartCaption", "Graph");
            DefaultDictionary.Add("TVChartReportCaption", "Graph");
            DefaultDictionary.Add("TVSetupsCaption", "Setups");
            // The Setups, Monitor Info, Safety Standards, User Standards and Probe Info captions
            // have no ReportCaption siblings here.
            DefaultDictionary.Add("TVDeviceInfoCaption", "Monitor Info");
            DefaultDictionary.Add("TVSafetyStandardsCaption", "Safety Standards");
            DefaultDictionary.Add("TVUserStandardsCaption", "User Standards");
            DefaultDictionary.Add("TVProbeInfoCaption", "Probe Info");

            // The column header key ends in TypeOfResult while the text says "Field Type". The
            // stored text is independent of the key.
            DefaultDictionary.Add("ColumnDSValuesTypeOfResult", "Field Type");
            DefaultDictionary.Add("ColumnDSValuesDateTime", "Date/Time");
            DefaultDictionary.Add("ColumnDSValuesLatitude", "Latitude");
            DefaultDictionary.Add("ColumnDSValuesLongitude", "Longitude");
            DefaultDictionary.Add("ColumnDSValuesAltitude", "Altitude");

            // The three Spatial Avg labels are separate keys. The first ends in a colon, and the
            // other two hold longer phrases after the colon.
            DefaultDictionary.Add("labelDSValuesSpatialAvg1", "Spatial Avg:");
            DefaultDictionary.Add("labelDSValuesSpatialAvg2", "Spatial Avg: All Positions Averaged");
            DefaultDictionary.Add("labelDSValuesSpatialAvg3", "Spatial Avg: Single Positions");
            // Placeholders $01$ to $04$ are filled by position: hours, minutes, seconds, then
            // interval seconds. Keep every token, in any order, when translating.
            DefaultDictionary.Add("labelDSValuesHST", "History: Period $01$h $02$' $03$'', Interval $04$s");
			// Five placeholders; $01$ is the start time, $02$ to $04$ the period, $05$ the
			// interval.
			DefaultDictionary.Add("labelDSValuesTimer", "Timer: Start Time $01$, Period $02$h $03$' $04$'', Interval $05$s");
            // The value ends in a space after "Threshold". An override that trims it changes the
            // spacing wherever this text is joined to another string.
            DefaultDictionary.Add("labelDSValuesCond1", "Condition: Threshold ");
            DefaultDictionary.Add("labelDSValuesCond2", "F = First Event, L = Last Event");

            DefaultDictionary.Add("labelDSGraphMarker", "Marker:");
            DefaultDictionary.Add("labelDSGraphLimit", "Limit:");
            // $01$ is the seconds per division; $02$ to $04$ form the period as h:m:s.
            DefaultDictionary.Add("labelDSGraphScaling","$01$s / Division\nPeriod: $02$:$03$:$04$");
            // The value starts with "\n", so the text opens on a new line. If $01$ were replaced
            // by 10, the last line would read "Interval: 10s".
            DefaultDictionary.Add("labelDSGraphTimer1", "\nTimer Logging\nInterval: $01$s");
            // This has the same layout as the Timer entry above: a leading "\n" and one $01$ token
            // before "s".
            DefaultDictionary.Add("labelDSGraphHistory1", "\nHistory\nInterval: $01$s");            

            DefaultDictionary.Add("labelDSInfoComment", "Comment");
            DefaultDictionary.Add("labelDSInfoLocation", "Site");
            DefaultDictionary.Add("labelDSInfoNoImage", "No Image");
            DefaultDictionary.Add("labelDSInfoWebbrowser", "Webbrowser");
            // The value holds one "\n", splitting the note into two lines.
            DefaultDictionary.Add("labelInfoCopyRight", "Image files are often copyrighted. Please make sure to\nnot violate any copyright laws when using images.");
            DefaultDictionary.Add("buttonItemImageAddClipboard", "From Clipboard");
            DefaultDictionary.Add("buttonItemImageAddFile", "From File");
            // The question is one line with no "\n", unlike most other question texts here.
            DefaultDictionary.Add("DeleteImageQuestion", "Delete Image! Are you sure?");
            // The value has the form "display name|URL template"; the part before "|" is the
            // label. $latdec$ and $lngdec$ are tokens for decimal latitude and longitude, not
            // positional placeholders.
            DefaultDictionary.Add("MapService01", "Mapquest|http://www.mapquest.com/maps/map.adp?formtype=latlong&latlongtype=decimal&latitude=$latdec$&longitude=$lngdec$");
            // Same "name|URL" layout and the same coordinate tokens as MapService01.
            DefaultDictionary.Add("MapService02", "Google Maps|http://maps.google.com/maps?q=$latdec$+$lngdec$");
 
		   
            // The text "Parameters" also appears under TVGeneralReportCaption. The keys are
            // separate.
            DefaultDictionary.Add("labelDSGeneralPara", "Parameters");
            
            // The text "Query Result:" is stored under labelDevInfoReadOut, labelProbeInfoReadOut
            // and labelReadOutSetups. Each has to be overridden on its own.
            DefaultDictionary.Add("labelDevInfoReadOut", "Query Result:");
            DefaultDictionary.Add("labelDevInfoModel", "Model");
            DefaultDictionary.Add("labelDevInfoSN", "S/N");
            DefaultDictionary.Add("labelDevInfoFWVersion", "Firmware Version");
            DefaultDictionary.Add("labelDevInfoFWUpdaterVersion", "Firmware Updater Version");
            // The device info date labels repeat texts used under the probe info keys below, under
            // different keys.
            DefaultDictionary.Add("labelDevInfoCalDate", "Calibration Date");
            DefaultDictionary.Add("labelDevInfoCalDueDate", "Calibration Due Date");
            DefaultDictionary.Add("labelDevInfoOption", "Option");
 
            DefaultDictionary.Add("labelProbeInfoReadOut", "Query Result:");
            DefaultDictionary.Add("labelProbeInfoModel", "Model");
            DefaultDictionary.Add("labelProbeInfoSN", "S/N");
            DefaultDictionary.Add("labelProbeInfoCalDate", "Calibration Date");
            DefaultDictionary.Add("labelProbeInfoCalDueDate", "Calibration Due Date");
            DefaultDictionary.Add("labelProbeInfoFieldType", "Type of Field");
            // Two frequency ranges, A and B, each get a lower and an upper label key. The four
            // texts differ only in the final letter and the word Lower or Upper.
            DefaultDictionary.Add("labelProbeInfoLowerFreqLimitA", "Lower Frequency Limit A");
            DefaultDictionary.Add("labelProbeInfoUpperFreqLimitA", "Upper Frequency Limit A");
            DefaultDictionary.Add("labelProbeInfoLowerFreqLimitB", "Lower Frequency Limit B");
            DefaultDictionary.Add("labelProbeInfoUpperFreqLimitB", "Upper Frequency Limit B");
            DefaultDictionary.Add("labelProbeInfoShaping", "Shaping");
            DefaultDictionary.Add("labelProbeInfoStandard", "Standard");
            DefaultDictionary.Add("labelProbeInfoLowerFieldLimit", "Lower Field Strength Limit");
            DefaultDictionary.Add("labelProbeInfoUpperFieldLimit", "Upper Field Strength Limit");
            // The button key uses the button prefix but sits in the probe info group.
            DefaultDictionary.Add("buttonProbeInfoCorrFactors", "Correction Factors");
		    
            DefaultDictionary.Add("SFDSetups", "Store Setups");
            // The filter for saving has one pair, while the open filter below adds an "All Files"
            // pair.
            DefaultDictionary.Add("SFDSetupsFilter", "Setup Files (*.nbc)|*.nbc");
            DefaultDictionary.Add("OFDSetups", "Open Setups");
            // Two pairs, four segments, the same layout as OFDDatabaseFilter. Only the extension
            // differs.
            DefaultDictionary.Add("OFDSetupsFilter", "Setup Files (*.nbc)|*.nbc|All Files (*.*)|*.*");
            DefaultDictionary.Add("labelReadOutSetups", "Query Result:");
            // The value has no tokens, while SetupsNotSentText on the next line holds one $01$.
            DefaultDictionary.Add("SetupsSentText","All setups have been overwritten successfully.");
            // $01$ sits where the device error is named. This class leaves the token as it is.
            DefaultDictionary.Add("SetupsNotSentText", "Setups not overwritten: device error $01$.");

            DefaultDictionary.Add("labelStandards", "Standards:");
            // The colon ends the stored text, with no space after it.
            DefaultDictionary.Add("labelUserStndDevice", "User Standard - Device:");
            
            DefaultDictionary.Add("labelStndsEField01", "E-Field");
            // The value ends in a colon and a space. The wizard label labelWSNewStndEFieldFreq
            // further down stores the same words without the trailing space.
            DefaultDictionary.Add("labelStndsEField02", "E-Field Stop Frequency: ");
            // The E-field columns and the H-field columns below store the same three texts under
            // separate keys. Changing one set leaves the other as it was.
            DefaultDictionary.Add("ColumnStndsEFreq", "Start Frequency");
            DefaultDictionary.Add("ColumnStndsEValue", "Value");
            DefaultDictionary.Add("ColumnStndsESteep", "Steepness");

            DefaultDictionary.Add("labelStndsHField01", "H-Field");
            // This has the same trailing colon and space as the E-field entry above.
            DefaultDictionary.Add("labelStndsHField02", "H-Field Stop Frequency: ");
            DefaultDictionary.Add("ColumnStndsHFreq", "Start Frequency");
            DefaultDictionary.Add("ColumnStndsHValue", "Value");
            DefaultDictionary.Add("ColumnStndsHSteep", "Steepness");

            DefaultDictionary.Add("buttonAddStnd", "Add");
            DefaultDictionary.Add("buttonEditStnd", "Edit");
            DefaultDictionary.Add("buttonDeleteStnd", "Delete");
            DefaultDictionary.Add("buttonStndGraph", "Display Graph");
            // The stored text holds no token. It is a fixed label for the copy button.
            DefaultDictionary.Add("buttonCopyUserStndDevice", "Add to User Standards");
            
            DefaultDictionary.Add("DelSegmentsQuestion", "Are you sure to delete the selected segments?");
            DefaultDictionary.Add("DelStandardsQuestion", "Are you sure to delete the selected standards?");
            // The value holds one "\n" between the two sentences.
            DefaultDictionary.Add("StndsNotSavedQuestion", "Not yet saved!\nExit view anyway?");
            // The value has no tokens. It is a fixed confirmation sentence.
            DefaultDictionary.Add("SafetyStndsSentText", "All safety standards have been overwritten successfully.");


            DefaultDictionary.Add("ColumnIndexSel", "Sel");
            DefaultDictionary.Add("ColumnIndexIndex", "Index");
            DefaultDictionary.Add("ColumnIndexSub", "Sub");
            // The key ends in Info while the text is "Period". Lookups go by the key, not the
            // text.
            DefaultDictionary.Add("ColumnIndexInfo", "Period");
            DefaultDictionary.Add("ColumnIndexMode", "Mode");
            DefaultDictionary.Add("ColumnIndexDateTime", "Date/Time");
            DefaultDictionary.Add("ColumnIndexSN", "S/N");
            DefaultDictionary.Add("ColumnIndexComment", "Comment");
            // Slots A1 to A5 come twice: DB for the database and DL for device memory. The slot
            // number, not the text, tells the keys apart; A4 is "Free Memory" in both sets.
            DefaultDictionary.Add("labelIndexInfoA1DB", "Filename");
            DefaultDictionary.Add("labelIndexInfoA2DB", "Directory");
            DefaultDictionary.Add("labelIndexInfoA3DB", "Size");
            DefaultDictionary.Add("labelIndexInfoA4DB", "Free Memory");
            DefaultDictionary.Add("labelIndexInfoA5DB", "Device Filter");
            DefaultDictionary.Add("labelIndexInfoA1DL", "Model");
            DefaultDictionary.Add("labelIndexInfoA2DL", "S/N");
            DefaultDictionary.Add("labelIndexInfoA3DL", "Calibration Date");
            DefaultDictionary.Add("labelIndexInfoA4DL", "Free Memory");
            DefaultDictionary.Add("labelIndexInfoA5DL", "Index Numbers");
            DefaultDictionary.Add("labelIndexSelectAll", "Select All");
            // The slash with spaces is part of the stored text.
            DefaultDictionary.Add("labelIndexToggle", "Select / Deselect");
            DefaultDictionary.Add("buttonIndexPlay", "Play");
            // This is a different key from buttonStop in the live measurement batch, and its text
            // is shorter.
            DefaultDictionary.Add("buttonIndexStop", "Stop");

            DefaultDictionary.Add("labelUnitCaption", "Unit");
            // "labelUnitCaption" and "labelUnit" store the same text "Unit". The standard-graph
            // and device-setup Unit labels further down are yet more separate keys.
            DefaultDictionary.Add("labelUnit", "Unit");
            DefaultDictionary.Add("labelNumberFormat", "Results Format");
            DefaultDictionary.Add("labelGPSData", "GPS Data");
            DefaultDictionary.Add("labelCombiProbeUnit", "Combi Probe Unit (E+H)");
            DefaultDictionary.Add("labelMarkerCaption", "Marker");
            DefaultDictionary.Add("buttonHighestPeak", "Highest Peak");
            DefaultDictionary.Add("labelGraphicalZoomCaption", "Graphical Zoom");
            DefaultDictionary.Add("labelYMin", "Y-Minimum");
            DefaultDictionary.Add("labelYMax", "Y-Maximum");
            DefaultDictionary.Add("labelMinTime", "Minimum Time");
            DefaultDictionary.Add("labelMaxTime", "Maximum Time");
            // The percent sign is a literal character in the value. GetDictionaryEntry does no
            // formatting on it.
            DefaultDictionary.Add("button100Percent", "100%");
            DefaultDictionary.Add("labelEvalCaption", "Evaluation");
            DefaultDictionary.Add("labelResultsDisplay", "Results Display");
            DefaultDictionary.Add("labelStyleCaption", "Style");
            // Three trace colour labels differ only in their last digit, both in the key and in
            // the text.
            DefaultDictionary.Add("labelLCTrace1", "Line Color Trace 1");
            DefaultDictionary.Add("labelLCTrace2", "Line Color Trace 2");
            DefaultDictionary.Add("labelLCTrace3", "Line Color Trace 3");
            DefaultDictionary.Add("labelLCMarker", "Marker Color");
            DefaultDictionary.Add("labelLCLimit", "Limit Color");
            DefaultDictionary.Add("labelLimitLineCaption", "Limit Line");
            DefaultDictionary.Add("labelLimitValueIndication", "Limit Value Indication");
            // "LimitValueIndicationOff" is a literal key distinct from the enum key "OFF". Both
            // store the same text with different casing of the key.
            DefaultDictionary.Add("LimitValueIndicationOff", "Off");
            // These three LimitValueIndication keys, together with labelLimitStnd, store plain
            // words. "Standard" appears under several of these keys.
            DefaultDictionary.Add("LimitValueIndicationStnd", "Standard");
            DefaultDictionary.Add("LimitValueIndicationPreset", "Preset");
            DefaultDictionary.Add("labelLimitPreset", "Limit Preset");
            DefaultDictionary.Add("labelLimitStnd", "Standard");
            DefaultDictionary.Add("labelLimitFreq", "Frequency");
            
            DefaultDictionary.Add("ApplicationSettingsFormTitle", "Preferences");
            // The tab item keys in this group store single words or short phrases. "tabItemMisc"
            // has no Pref part in its key, unlike the three before it.
            DefaultDictionary.Add("tabItemPrefDateTime", "Date / Time");
            DefaultDictionary.Add("tabItemPrefDirectories", "Directories");
            DefaultDictionary.Add("tabItemPrefExport", "Export (CSV)");
            DefaultDictionary.Add("tabItemMisc", "Miscellaneous");
            DefaultDictionary.Add("tabItemGPS", "GPS");
            DefaultDictionary.Add("tabItemReport", "Report");
            DefaultDictionary.Add("labelDateFormat", "Date Format");
            // The date format texts are labels for the choices. This class does not use them to
            // parse or format dates.
            DefaultDictionary.Add("radioButtonDateFormatDDMMYYYY", "DD.MM.YYYY");
            DefaultDictionary.Add("radioButtonDateFormatMMDDYYYY", "MM/DD/YYYY");
            DefaultDictionary.Add("radioButtonDateFormatYYYYMMDD", "YYYY-MM-DD");
            DefaultDictionary.Add("labelTimeFormat", "Time Format");
            // The space between the number and "h" is part of the stored text.
            DefaultDictionary.Add("radioButton12h", "12 h");
            DefaultDictionary.Add("radioButton24h", "24 h");
            DefaultDictionary.Add("labelSync", "Synchronization");
            // The two checkbox texts are sentences, stored as they are.
            DefaultDictionary.Add("checkBoxCheckDeviation", "Check deviation automatically");
            DefaultDictionary.Add("checkBoxConfirmCorr", "Request for confirmation");

            DefaultDictionary.Add("labelPathDatabase", "Database");
            DefaultDictionary.Add("PathDescriptionDatabase", "Choose default folder for databases.");
            DefaultDictionary.Add("labelPathExport", "File Export");
            // The value holds one "\n" between its two sentences, as PathDescriptionStandards does
            // further down.
            DefaultDictionary.Add("PathDescriptionExport", "Choose folder for export (e.g. CSV-Export).\nExported files will be saved in this folder.");
            DefaultDictionary.Add("labelPathSetups", "Instrument Setups");
            DefaultDictionary.Add("PathDescriptionSetups", "Choose default folder for instrument setups.");
            DefaultDictionary.Add("labelPathStandards", "User Standards");
            DefaultDictionary.Add("PathDescriptionStandards", "Choose folder for user standards.\nUser standards will be saved in this folder and loaded from there.");
            
            DefaultDictionary.Add("labelDecimalSeparator", "Decimal Separator");
            // The decimal and column separator choices each have their own "Comma" key, so the
            // same text is stored twice under different keys.
            DefaultDictionary.Add("radioButtonDecSepComma", "Comma");
            DefaultDictionary.Add("radioButtonDecSepPoint", "Dot");
            DefaultDictionary.Add("labelColoumSeparator", "Column Separator");
            DefaultDictionary.Add("radioButtonColSepComma", "Comma");
            DefaultDictionary.Add("radioButtonColSepSemicolon", "Semicolon");
            // The text is the word "Tabulator", not a tab character.
            DefaultDictionary.Add("radioButtonColSepTab", "Tabulator");

            DefaultDictionary.Add("labelProgramStart", "Program Start");
            DefaultDictionary.Add("checkBoxStartMeas", "Run Live Measurement automatically");
            DefaultDictionary.Add("labelNextCal", "Calibration Reminder");
            // The value ends in a space after "reminder". An override that trims it changes the
            // spacing of the checkbox text.
            DefaultDictionary.Add("checkBoxWarnCal", "Enable reminder ");
            // The text is a phrase with no number. This class does not insert any count of days.
            DefaultDictionary.Add("labelBeforeCal", "Days before due date");

            DefaultDictionary.Add("labelGPSFormat", "GPS Format");         
            // "DMS", "MinDec" and "DegDec" are radio texts. Each has a companion label key on the
            // following line that holds a pattern string.
            DefaultDictionary.Add("radioButtonGPSFormatDMS", "DMS");
            // The value is display text describing the format; the quote marks are part of the
            // string.
            DefaultDictionary.Add("labelGPSFormatDMS", "deg°mm'ss.s''N(S,E,W)");
            DefaultDictionary.Add("radioButtonGPSFormatMinDec", "MinDec");
            // The parenthesised minus and the degree sign are literal characters in the text. This
            // class does not read the value as a pattern.
            DefaultDictionary.Add("labelGPSFormatMinDec", "(-)ddd°mm.mmm");
            DefaultDictionary.Add("radioButtonGPSFormatDegDec", "DegDec");
            // The text "(-)ddd.ddddd" is display text only. Nothing here uses it to format a
            // coordinate.
            DefaultDictionary.Add("labelGPSFormatDegDec", "(-)ddd.ddddd");
            
            DefaultDictionary.Add("labelGPSAltitude", "GPS Altitude");
            // The unit symbols in square brackets are part of the stored texts.
            DefaultDictionary.Add("radioButtonGPSAltMeter", "Meter [m]");
            DefaultDictionary.Add("radioButtonGPSAltFeet", "Foot [ft]");
            DefaultDictionary.Add("radioButtonGPSAltYard", "Yard [yd]");

            DefaultDictionary.Add("labelReportElements", "Items to be included");
            // Report item checkbox texts are plain labels. "Comment" and "Images" repeat texts
            // stored under other keys.
            DefaultDictionary.Add("checkBoxReportDeviceInfo", "Device Infos");
            DefaultDictionary.Add("checkBoxReportCalDueDate", "Calibration Due Date");
            DefaultDictionary.Add("checkBoxReportLocation", "GPS Coordinates / Location");
            DefaultDictionary.Add("checkBoxReportComment", "Comment");
            DefaultDictionary.Add("checkBoxReportPictures", "Images");
            DefaultDictionary.Add("checkBoxReportTableValues", "Table with Values");
            DefaultDictionary.Add("checkBoxReportGraph", "Graph");
            DefaultDictionary.Add("checkBoxReportParameters", "Measurement Parameters");
            // "labelPathLogo" stores only the word "Logo". The longer description is under its own
            // key further down.
            DefaultDictionary.Add("labelPathLogo", "Logo");
            
            
            DefaultDictionary.Add("PrinterSettingsFormTitle", "Printer Setup");
            DefaultDictionary.Add("groupBoxPrinter", "Printer");
            DefaultDictionary.Add("labelPrinterName", "Name:");
            DefaultDictionary.Add("buttonPrinterProperties", "Properties...");
            // The printer status texts are four separate keys with single-word or two-word values.
            DefaultDictionary.Add("PrinterStatusUnknown", "Unknown");
            DefaultDictionary.Add("PrinterStatusIdle", "Idle");
            DefaultDictionary.Add("PrinterStatusPrinting", "Printing");
            DefaultDictionary.Add("PrinterStatusWarmingUp", "Warming Up");
            
            // The edit box caption and the button text use separate keys, even where the words
            // overlap, such as "Edit".
            DefaultDictionary.Add("StndEditBoxEditCaption", "Edit Value");
            DefaultDictionary.Add("StndEditBoxNewCaption", "Add Value");
            DefaultDictionary.Add("StndEditBoxEditButton", "Edit");
            DefaultDictionary.Add("StndEditBoxNewButton", "Add");
            DefaultDictionary.Add("labelEditSegBoxFreq", "Start Frequency:");
            DefaultDictionary.Add("labelEditSegBoxValue", "Value:");
            DefaultDictionary.Add("labelEditSegBoxSteep", "Steepness:");
            // The three validation messages share the pattern "field: Invalid Value" in text, but
            // each has its own key.
            DefaultDictionary.Add("StndEditWrongFreqMsg", "Frequency: Invalid Value");
            DefaultDictionary.Add("StndEditWrongValueMsg", "Value: Invalid Value");
            DefaultDictionary.Add("StndEditWrongSteepMsg", "Steepness: Invalid Value");

            DefaultDictionary.Add("EditValueBoxCaption", "Edit Value");
            DefaultDictionary.Add("labelEditValueBox", "Value:");
            // The value is a full sentence ending in "!".
            DefaultDictionary.Add("EditValueWrongValueMsg", "The string entry can not be converted to a decimal value!");

            DefaultDictionary.Add("EditDateBoxCaption", "Edit Date");
            DefaultDictionary.Add("EditTimeBoxCaption", "Edit Time");
            // The "(hh:mm:ss)" part is literal display text. It is not used to parse input here.
            DefaultDictionary.Add("labelEditTimeBox", "Time (hh:mm:ss):");

            // The angle brackets are literal characters in the wizard button texts.
            DefaultDictionary.Add("buttonWizardBack", "< Back");
            DefaultDictionary.Add("buttonWizardNext", "Next >");
            // The same text "Cancel" is stored under buttonCancel and under this key. Each is
            // overridden separately.
            DefaultDictionary.Add("buttonWizardCancel", "Cancel");
            
            DefaultDictionary.Add("WizardDeviceFilterCaption", "Device Filter");
            // Header keys come in pairs ending 1 and 2. Here the second of the pair maps to an
            // empty text.
            DefaultDictionary.Add("WSDeviceFilterHeader1", "Select Device");
            // The value is deliberately empty. A lookup returns an empty string, not the "XXX"
            // placeholder, because the key exists.
            DefaultDictionary.Add("WSDeviceFilterHeader2", "");
            DefaultDictionary.Add("labelWSDFAvailableDevices", "Available Devices:");
            DefaultDictionary.Add("buttonWSDFApply", "Apply");

            DefaultDictionary.Add("WizardDelDatasetsCaption", "Delete Datasets");
            DefaultDictionary.Add("WSDelDatasetsOrArchiveHeader1", "Select What to Delete");
            // The long sentence is stored as one line with no "\n".
            DefaultDictionary.Add("WSDelDatasetsOrArchiveHeader2", "Choose either to delete the selected datasets or the entire database.");
            DefaultDictionary.Add("radioButtonWSDelDatasets", "Selected Datasets");
            DefaultDictionary.Add("radioButtonWSDelArchive", "Entire Database");
            DefaultDictionary.Add("buttonWSDelDatasets", "Delete");

            DefaultDictionary.Add("WizardDelAllDevMemCaption", "Delete All Datasets in Device Memory");
            DefaultDictionary.Add("WSDelAllDevMemHeader1", "Delete all stored datasets in device memory");
            DefaultDictionary.Add("WSDelAllDevMemHeader2", "To delete all datasets via remote command choose yes");
            // The arrow is two literal characters, "-" and ">", inside the text.
            DefaultDictionary.Add("RadioButtonWSDelAllDevMem", "Yes -> Delete all datasets in device memory");
            DefaultDictionary.Add("RadioButtonWSDelAllCancel", "No -> Cancel");
            DefaultDictionary.Add("buttonWSDelAllDevMem", "Delete All");
			

            DefaultDictionary.Add("WizardFirmwareUpdateCaption", "Firmware Update");
            // The first header stores a one-word text ending in "!". Header 2 holds the
            // instruction.
            DefaultDictionary.Add("WSFWUpdateInitialWordsHeader1", "Attention!");
            DefaultDictionary.Add("WSFWUpdateInitialWordsHeader2", "Please read the following information carefully.");
            // A long multi-paragraph message; "\n\n" separates the paragraphs shown in the wizard.
            DefaultDictionary.Add("labelWSFWUpdateInitialWords01", "You are going to update the NBM instrument firmware.\nIt is strongly recommended to download all measurement results and setups from the NBM\nto your PC before you continue.\n\nTo download the measurement results now, press <Cancel> to exit.\n\nThe instrument is designed to keep results and configuration data even when updated.\nHowever Jalvanor can not guarantee that your measurement results will still be available after update.\n\nPress <Next> to continue with the update. The update process takes approx. 5 minutes. ");

            DefaultDictionary.Add("WSFWUpdateSelectFileHeader1", "File Selection");
            // Header 2 is a plain sentence. It has no token for a file name.
            DefaultDictionary.Add("WSFWUpdateSelectFileHeader2", "Please select the current firmware file.");
            // FileDialog filter pair limiting the selection to *.nfw files.
            DefaultDictionary.Add("WSFWUpdateFilter", "Update Files (*.nfw)|*.nfw");
            DefaultDictionary.Add("labelWSFWUpdateFile", "File Name:");
            // The value holds one "\n" between its two sentences.
            DefaultDictionary.Add("WrongPacketChecksumText", "Checksum Error.\nUpdate file is corrupt.");
            // The value holds one "\n". The program name inside it is fixed text.
            DefaultDictionary.Add("WrongTSVersionText", "A newer version of RadMan 2-TS is required.\nPlease install the latest version.");

            DefaultDictionary.Add("WSFWUpdateReadmeHeader1", "Readme");
            DefaultDictionary.Add("WSFWUpdateReadmeHeader2", "Important Information!");
            // The apostrophe is a plain character inside the C# string and needs no escape.
            DefaultDictionary.Add("checkBoxFWUpdateReadme", "I've read the information above");
            
            DefaultDictionary.Add("WSFWUpdateFirmwareHeader1", "Firmware update");
            // The text states a duration in plain words. Nothing in this class measures time.
            DefaultDictionary.Add("WSFWUpdateFirmwareHeader2", "The process takes approx. 5 minutes. Please be patient ...");
            DefaultDictionary.Add("WSFWUpdateBootloader", "Bootloader Update ...");
            DefaultDictionary.Add("WSFWUpdateErasing", "Erasing Flash Memory ...");
            // The three progress texts in this group end in " ...", with a space before the dots.
            DefaultDictionary.Add("WSFWUpdateProgramming", "Programming Flash Memory ...");
            DefaultDictionary.Add("labelWSFWUpdateSuccess", "Update successfully finished!");
            DefaultDictionary.Add("labelWSFWUpdateError", "Error - Update aborted!");
            // The text "Finish" is stored again under the zip import and zip export finish
            // buttons.
            DefaultDictionary.Add("buttonWSFWUpdateFinish", "Finish");

            DefaultDictionary.Add("WizardBmpDownloadCaption", "Download Screen Dump");
            DefaultDictionary.Add("WSBmpDownloadGetBmpHeader1", "Screen Dump");
            // Header 2 is a plain sentence with no token.
            DefaultDictionary.Add("WSBmpDownloadGetBmpHeader2", "Download and store a device screen dump.");
            
            // The default value is not English, unlike the rest of the table; a user table can
            // override it.
            DefaultDictionary.Add("buttonWSBmpDownloadGet", "Aktualisieren");
            // "Save..." keeps three literal dots, and "Close" repeats the buttonClose text under a
            // different key.
            DefaultDictionary.Add("buttonWSBmpDownloadSave", "Save...");
            DefaultDictionary.Add("buttonWSBmpDownloadClose", "Close");

            DefaultDictionary.Add("WizardNewStandardCaption", "Add Standard");
            DefaultDictionary.Add("WizardEditStandardCaption", "Edit Standard");
            DefaultDictionary.Add("WSNewStndModeHeader1", "Mode");
            DefaultDictionary.Add("WSNewStndModeHeader2", "Select Mode");
            // The two radio texts are full sentences, and the second ends in "(empty)".
            DefaultDictionary.Add("radioButtonWSStndBased", "Create a new Standard based on an existing one");
            DefaultDictionary.Add("radioButtonWSNewStnd", "Create a new Standard (empty)");
            DefaultDictionary.Add("WSNewStndSelectStndHeader1", "Select Standard");
            DefaultDictionary.Add("WSNewStndSelectStndHeader2", "Select a Standard to be used as a default for the new Standard.");
            DefaultDictionary.Add("labelWSNewStndAvailable", "Available Standards:");
            DefaultDictionary.Add("WSNewStndEditHeader1", "Name and Start Frequency");
            DefaultDictionary.Add("WSNewStndEditHeader2", "Enter the name and start frequency of the standard.");
            DefaultDictionary.Add("labelWSNewStndName", "Name:");
            // The text ends in a colon with no trailing space, unlike labelStndsEField02.
            DefaultDictionary.Add("labelWSNewStndEFieldFreq", "E-Field Stop Frequency:");
            DefaultDictionary.Add("labelWSNewStndHFieldFreq", "H-Field Stop Frequency:");
            DefaultDictionary.Add("buttonWSNewStnd", "Add");
            DefaultDictionary.Add("buttonWSEditStnd", "Edit");
            DefaultDictionary.Add("WSNewStndWrongFreqMsg", "Frequency: Invalid Value");
            // The value starts with "Attention:" and is a single line.
            DefaultDictionary.Add("WSNewStndWrongStopFreqMsg", "Attention: Stop Frequency is lower than Start Frequency.");

            DefaultDictionary.Add("WizardActivateOptionsCaption", "Activate Options");
            DefaultDictionary.Add("labelWSAOAvailableOptions", "Available Options:");
            DefaultDictionary.Add("buttonWSAOActivate", "Activate");
            DefaultDictionary.Add("buttonWSAODeactivate", "Deactivate");
            // The colon ends the stored label text.
            DefaultDictionary.Add("labelWSAOOptionCode", "Option Code:");
            // The question is one line with no "\n".
            DefaultDictionary.Add("WSAODeactivateQuestion", "Are you sure that you want to deactivate the selected option?");
 
            // The import keys mirror the export keys below, but the key names do not line up
            // exactly; import has DSSelection steps that export lacks.
            DefaultDictionary.Add("WizardZipImportTitle", "Import from ZIP File");
            DefaultDictionary.Add("WSZipImportSelectFileHeader1", "ZIP File Selection");
            DefaultDictionary.Add("WSZipImportSelectFileHeader2", "Select the ZIP file to import from.");
            DefaultDictionary.Add("labelWSZipImportFile", "File Name:");
            // Both zip filters store the same single "description|pattern" pair under different
            // keys.
            DefaultDictionary.Add("WSZipImportFilter", "ZIP Files (*.zip)|*.zip");
            // The value is a fixed sentence with no token for an error detail.
            DefaultDictionary.Add("ZipArchiveUnexpectedError", "An unexpected error occured while opening the ZIP file.");
            DefaultDictionary.Add("WSZipImportComplSelHeader1", "Import single dataset or entire database");
            DefaultDictionary.Add("WSZipImportComplSelHeader2", "Select if you want to import specific datasets or all at once.");
            DefaultDictionary.Add("radioButtonWSZipImportSelected", "Selected Datasets");
            DefaultDictionary.Add("radioButtonWSZipImportComplete", "Entire Database");
            DefaultDictionary.Add("WSZipImportDSSelectionHeader1", "Dataset Selection");
            DefaultDictionary.Add("WSZipImportDSSelectionHeader2", "Select the datasets you want to import.");
            DefaultDictionary.Add("labelWSZipImportAvailableDSs", "Available datasets:");
            // The import progress key has Header1 and no Header2 in this file. A lookup of a
            // Header2 here would miss and return the placeholder.
            DefaultDictionary.Add("WSZipImportProgressHeader1", "Import of Datasets");
            DefaultDictionary.Add("buttonWSZipImportFinish", "Finish");

            DefaultDictionary.Add("WizardZipExportTitle", "Export to ZIP File");
            DefaultDictionary.Add("WSZipExportSelectFileHeader1", "ZIP File Selection");
            DefaultDictionary.Add("WSZipExportSelectFileHeader2", "Select the ZIP file to export to.");
            // The filter value is the same as WSZipImportFilter above, with one pair and two
            // segments.
            DefaultDictionary.Add("WSZipExportFilter", "ZIP Files (*.zip)|*.zip");
            DefaultDictionary.Add("labelWSZipExportFile", "File Name:");
            DefaultDictionary.Add("WSZipExportComplSelHeader1", "Export single datasets or entire database");
            DefaultDictionary.Add("WSZipExportComplSelHeader2", "Select if you want to export specific datasets or all at once.");
            DefaultDictionary.Add("radioButtonWSZipExportDatasets", "Selected Datasets");
            DefaultDictionary.Add("radioButtonWSZipExportArchive", "Entire Database");
            // The key is spelled as it stands. Callers must pass that exact string for the lookup
            // to hit.
            DefaultDictionary.Add("WSZipExportProgessHeader1", "Export of Datasets");
            // The two export progress texts end in " ...", like the firmware progress texts.
            DefaultDictionary.Add("WSZipExportCreateTempDB", "Create temporary database ...");
            DefaultDictionary.Add("WSZipExportCreateZip", "Create ZIP File ...");
            DefaultDictionary.Add("labelWSZipExportFinished", "Datasets successfully exported.");
            DefaultDictionary.Add("buttonWSZipExportFinish", "Finish");

            // The value is a fixed sentence with no token.
            DefaultDictionary.Add("labelMsgsNoSupport", "The device does not support this function.");


            DefaultDictionary.Add("labelCSVFileContents", "File Contents");
            // The two CSV radio texts are full sentences.
            DefaultDictionary.Add("radioButtonCSVSeparateFile", "Export each dataset to a separate file");
            DefaultDictionary.Add("radioButtonCSVOneFile", "Export datasets to one single file");



            // The up and down tooltip keys store the same sentence. Either one can be overridden
            // alone.
            DefaultDictionary.Add("buttonReportItemUp", "Arranges items in a desired order.");
            DefaultDictionary.Add("buttonReportItemDown", "Arranges items in a desired order.");
            DefaultDictionary.Add("PathDescripitionReportLogo", "Select the bitmap file with your logo.\nThe logo appears in the header of test reports.");
            // The value is a fixed sentence. This class does not choose or load any logo.
            DefaultDictionary.Add("DescriptionReportDefaultLogo", "Jalvanor logo shall be used in page headers of reports.");

            DefaultDictionary.Add("labelGPSSiteData", "GPS Site Data");
            DefaultDictionary.Add("checkBoxSiteAutoFill", "Auto Fill Site Data");
            DefaultDictionary.Add("labelSiteAutoFillRadius", "Search Radius");
            // The value holds one "\n" between its two sentences.
            DefaultDictionary.Add("PathDescriptionSitesFile", "Choose a file that contains coordinates and descriptions of sites.\nThese informations will be used to auto fill site data.");
            // $01$ is replaced with the count of imported datasets.
            DefaultDictionary.Add("XDatasetsImported", "$01$ datasets successfully imported.");
            // $01$ is replaced with the count of datasets skipped because they already exist.
            DefaultDictionary.Add("XDatasetsAlreadyExist", "$01$ already existing datasets were not imported.");

            // Enum-keyed entries are spread through the whole method and the LiveMeas helper, not
            // kept in one block. A new teNBM key has to be checked against all of them.
            DefaultDictionary.Add(teNBM.CONTINUOUS.ToString(), "Continuous");
            DefaultDictionary.Add(teNBM.DISCRETE.ToString(), "Discrete");
            DefaultDictionary.Add(teNBM.PERMANENT.ToString(), "Permanent");
            // The key is the mixed-case member name "PostAverage", and the text adds a hyphen.
            DefaultDictionary.Add(teNBM.PostAverage.ToString(), "Post-Average");
            // The literal key "labelPostAvgTime" is separate from the enum key "PostAverage"
            // above.
            DefaultDictionary.Add("labelPostAvgTime", "Post-Average Time");

            DefaultDictionary.Add("ribbonBarInfo", "Info");
            // The value is a fixed label with no token.
            DefaultDictionary.Add("buttonItemOpenInWord", "Open in Word");
            DefaultDictionary.Add("SafetyStndsDeleteAllError", "An error occured while deleting existing safety standards.");
            DefaultDictionary.Add("WSZipExportCreateZipError", "An unexpected error occured while creating the ZIP file.");
            DefaultDictionary.Add("PrintReportError", "An Error occured while printing the report.\nPlease check your printer.");
            DefaultDictionary.Add("labelColorCondIn", "Condition Color 'IN'");
            // The single quotes are literal characters in both condition colour texts.
            DefaultDictionary.Add("labelColorCondOut", "Condition Color 'Out'");
            // $01$ is the upper threshold and $02$ the lower threshold.
            DefaultDictionary.Add("labelDSValuesCond1_1", "Condition: Upper Threshold $01$\nLower Threshold $02$");
            // The value starts with "\n" and ends in a space after "Threshold", the same as
            // labelDSValuesCond1.
            DefaultDictionary.Add("labelDSGraphCond1", "\nConditional Logging\nThreshold ");
            // This graph variant has no leading "\n", unlike labelDSGraphCond1. It uses $01$ and
            // $02$ in the same roles as labelDSValuesCond1_1.
            DefaultDictionary.Add("labelDSGraphCond1_1", "Conditional Logging\nUpper Threshold $01$\nLower Threshold $02$");
            DefaultDictionary.Add("labelDSZoomed", "Zoomed");
			
			// $01$ is minutes and $02$ seconds, written with the ' and '' marks.
			DefaultDictionary.Add("labelDSPostAvg", "Averaging Time: $01$' $02$''");
			// The key uses the button prefix inside the DS info group. Its text is the single word
			// "Learn".
			DefaultDictionary.Add("buttonDSInfoLearnSite", "Learn");
            // The value ends in three dots, the same as the other dialog-opening button texts.
            DefaultDictionary.Add("buttonEditSitesList", "Edit List...");


            DefaultDictionary.Add("labelStndGraphUnit", "Unit");
            DefaultDictionary.Add("labelStndGraphFreq", "Frequency");
            // The three standard-graph labels are separate keys from the earlier "Unit" and
            // "Frequency" labels, even though two of the texts match.
            DefaultDictionary.Add("labelStndGraphLimit", "Exposure Limit");
            DefaultDictionary.Add("WizardEditSitesTitle", "Sites");
            DefaultDictionary.Add("WSEditSitesHeader1", "Edit Sites");
            // The header pair for the sites wizard uses the same Header1 and Header2 pattern as
            // the other wizard steps.
            DefaultDictionary.Add("WSEditSitesHeader2", "Edit or delete site data.");

            // The value holds one "\n" between its two sentences.
            DefaultDictionary.Add("SetupNotForDeviceText", "Setup(s) of connected meter can't be overwritten.\nThe current setup is dedicated to another device type.");
            DefaultDictionary.Add("labelDeviceSetupAvgTime", "Averaging Time");
            DefaultDictionary.Add("labelDeviceSetupUnit", "Unit");
            DefaultDictionary.Add("labelDeviceSetupAlarmFct", "Alarm Function");        
            // The N and S alarm limit keys each store their own text. The key endings do not
            // appear in the text.
            DefaultDictionary.Add("labelDeviceSetupAlarmN", "Alarm Limit Flat Probe");   
            DefaultDictionary.Add("labelDeviceSetupAlarmS", "Alarm Limit Shaped Probe"); 
            DefaultDictionary.Add("labelDeviceSetupBacklight", "LCD Backlight");        
            DefaultDictionary.Add("labelDeviceSetupAutoPower", "Auto Power-Off");  
            // The device setup labels in this group are plain phrases, and some repeat texts
            // stored elsewhere, such as "Averaging Time".
            DefaultDictionary.Add("labelDeviceSetupAutoZero", "Auto-Zero Interval");
            DefaultDictionary.Add("labelDeviceSetupSpatialMode", "Spatial AVG Mode");
            DefaultDictionary.Add("labelDeviceSetupAlarm1Thresh", "Alarm 1 Threshold");
            DefaultDictionary.Add("labelDeviceSetupAlarm2Thresh", "Alarm 2 Threshold");
            DefaultDictionary.Add("labelDeviceSetupAlarmMode", "Alarm Mode");
            DefaultDictionary.Add("labelDeviceSetupFiberOpticMode", "Fiber Optic Mode");
            DefaultDictionary.Add("labelDeviceSetupLoggingInterval", "Logging Interval");
            DefaultDictionary.Add("labelDeviceSetupHistoryRange", "History Range");
            DefaultDictionary.Add("labelDeviceSetupFactoryDefaults", "Reset to Factory Defaults");
            DefaultDictionary.Add("labelDeviceSetupSpare", "Spare");
            // This label key is a literal and is separate from the long literal key about the same
            // value at the end of the method.
            DefaultDictionary.Add("labelDeviceSetupSensorIntegrationTime", "Sensor Integration Time");

            DefaultDictionary.Add("EditFrequencyBoxCaption", "Edit Frequency");
            // The colon ends the stored label text, the same as in the other edit box labels.
            DefaultDictionary.Add("labelEditFrequencyBox", "Frequency:");

            DefaultDictionary.Add("EditDurationBoxCaption", "Edit Duration");
            // The "(hh:mm:ss)" part is display text in the label, the same as in labelEditTimeBox.
            DefaultDictionary.Add("labelEditDurationBox", "Duration (hh:mm:ss):");

            // $01$ is the number done so far and $02$ the total.
            DefaultDictionary.Add("labelWordExcelSubsExported", "$01$ of $02$ subdatasets exported");
            // The same "$01$ of $02$" layout as the line before: $01$ is the count done and $02$
            // the total.
            DefaultDictionary.Add("labelDeviceMemoryDSsImported", "$01$ of $02$ datasets imported");

            DefaultDictionary.Add("WSFWSwitchToUpdaterHeader1", "Switch on Device");
            // The value is a single instruction sentence with no "\n".
            DefaultDictionary.Add("WSFWSwitchToUpdaterHeader2", "Please press the On/Off key until update of firmware begins.");
            // The value holds two "\n", so the stored message has three lines.
            DefaultDictionary.Add("WrongPacketDeviceType", "Wrong device type.\nFirmware of the connected device\ncan't be updated with this update file.");
            DefaultDictionary.Add("FWUpdateBatteryLowText", "Firmware Update can't be performed.\nBattery is too low. Please connect power supply.");
            // The value holds two "\n", giving three lines.
            DefaultDictionary.Add("FWUpdateNoPowerSupply", "Firmware Update can't be performed.\nPower supply is not connected.\nPlease connect power supply.");
            // The value holds three lines, the last being the same "Unable to maintain
            // connection." wording as the Comm error texts.
            DefaultDictionary.Add("ResponseQueueOverflowMsg", "Your system operated at full capacity over a longer time.\nResponses from device could not be processed any more.\nUnable to maintain connection.");
            DefaultDictionary.Add("checkBoxWSBmpDownloadCyclic", "Refresh cyclically");
            // "Help" is the last entry before the helper call. Anything added after the call is
            // inserted only once the helper returns without throwing.
            DefaultDictionary.Add("buttonItemHelp", "Help");
        
            // Adds the remaining entries to the same instance. It has to run after
            // DefaultDictionary is created above, and its keys have to be unique across both
            // methods.
            CreateDefaultDictionaryLiveMeas();

            // If CreateDefaultDictionaryLiveMeas throws, this line and all those after it never
            // run, and DefaultDictionary keeps only the entries added so far.
            DefaultDictionary.Add(teNBM.EHP_SPECTRUM.ToString(), "EHP_Spectrum");
            DefaultDictionary.Add(teNBM.EHP_STANDARD.ToString(), "EHP_Standard");
            DefaultDictionary.Add(teNBM.EHP_XYZ.ToString(), "EHP_XYZ");
            DefaultDictionary.Add(teNBM.EHP_MONITOR.ToString(), "EHP_Monitor");
            // Each EHP_ member's text repeats its member name with the case changed after the
            // prefix. For example, the key "EHP_TIME" maps to "EHP_Time".
            DefaultDictionary.Add(teNBM.EHP_TIME.ToString(), "EHP_Time");

            DefaultDictionary.Add("ColumnDSValuesSpan", "Span");
            DefaultDictionary.Add("ColumnDSValuesWideband", "Wideband");
            DefaultDictionary.Add("ColumnDSValuesHighestPeak", "Highest Peak");
            // These column header keys continue the ColumnDSValues group started earlier in the
            // method. They must not repeat any of its keys.
            DefaultDictionary.Add("ColumnDSValuesPeakFrequency", "Peak Frequency");
 
            DefaultDictionary.Add("label1DSValuesLFS", "Spectrum");
            DefaultDictionary.Add("label1DSValuesLFST", "Standard");
            // The "label1" and "label2" prefixes are part of the keys as written. A lookup with
            // "labelDSValues" instead would miss.
            DefaultDictionary.Add("label2DSValuesAvg", "Averaging Samples");
            // Six placeholders; $06$ is the span, added to the layout of labelDSValuesTimer.
            DefaultDictionary.Add("label1DSValuesLFT", "Timer: Start Time $01$, Period $02$h $03$' $04$'', Interval $05$ s, Span $06$");
            // The text is the single word "Median", with no token.
            DefaultDictionary.Add("label2DSValuesLFT", "Median");

            DefaultDictionary.Add("EHPModeOnText", "Not possible with EHP-50");

            
            // The caption "Edit" also appears under other keys, such as buttonEditStnd.
            DefaultDictionary.Add("EditSetupNameBoxCaption", "Edit");
            DefaultDictionary.Add("EditValueWrongCharMsg", "Invalid character!");
            DefaultDictionary.Add("EditValueNoCharMsg", "The string length have to be at least one character!");
            // The value holds one "\n". Its wording matches WrongTSVersionText, with a different
            // subject.
            DefaultDictionary.Add("WrongNBMVersionText", "A newer firmware version for NBM is required.\nPlease install the latest version.");
            DefaultDictionary.Add(teNBM.PostAvgRMS.ToString(), "Post-Average RMS");
            DefaultDictionary.Add(teNBM.PostAvgMean.ToString(), "Post-Average Mean");
            // The text holds a comma, and the key is the mixed-case member name "ActualMedian".
            DefaultDictionary.Add(teNBM.ActualMedian.ToString(), "Actual, Median");



            // The value starts with "\n" and holds two tokens: $01$ for the interval before "s",
            // and $02$ after "Span:".
            DefaultDictionary.Add("labelDSGraphLFT", "\nTimer Logging\nInterval: $01$s, Span: $02$");
            // $01$ and $02$ are placed side by side with no separator, for example a number
            // followed by its unit.
            DefaultDictionary.Add("labelDSFreqGraphScaling", "$01$$02$ / Division");
            DefaultDictionary.Add("labelMinFreq", "Minimum Frequency");
            // The frequency minimum and maximum labels are separate from labelYMin and labelYMax.
            DefaultDictionary.Add("labelMaxFreq", "Maximum Frequency");
            DefaultDictionary.Add("buttonNextHighestPeak", "Next Highest");
            // The key names end in Peak, while the texts are "Next Highest" and "Next Lowest"
            // without that word.
            DefaultDictionary.Add("buttonNextLowestPeak", "Next Lowest");
            
            DefaultDictionary.Add("DigitalDisplayTooltypText", "Digital display");
            // The tooltip and the window title store the same text under two keys.
            DefaultDictionary.Add("LiveValueFormTitle", "Digital display");

            DefaultDictionary.Add(teNBM.EHP_WPM.ToString(), "EHP_WPM");
            // The key is "EHP_WPM_HIST" and the text "EHP_WPM_Hist", following the same case
            // change as the other EHP_ entries.
            DefaultDictionary.Add(teNBM.EHP_WPM_HIST.ToString(), "EHP_WPM_Hist");

            // A hyphen is allowed in a key, as is any string. A lookup must pass "labelW-Peak"
            // exactly.
            DefaultDictionary.Add("labelW-Peak", "WPM");
            // The escaped quotes put $01$ in literal quotation marks in the output.
            DefaultDictionary.Add("labelDSValuesWPV", "Standard (WPM) \"$01$\" , $02$: $03$ ");

            // The column keys continue the ColumnDSValues group and must stay distinct from the
            // earlier ones in it.
            DefaultDictionary.Add("ColumnDSValuesWeightedPeak", "Weighted Peak");
            DefaultDictionary.Add("ColumnDSValuesNotice", "Notice");

            // The key is the mixed-case member name "Overdriven", and the stored text is the same
            // word.
            DefaultDictionary.Add(teNBM.Overdriven.ToString(), "Overdriven");
            // Maps to an empty string, so the lookup succeeds and shows nothing rather than the
            // missing-key placeholder.
            DefaultDictionary.Add(teNBM.Dummy.ToString(), "");

            // Literal keys; they cannot collide with buttonYes/buttonNo or with any enum name
            // unless teNBM has members named exactly "Yes" or "No".
            DefaultDictionary.Add("Yes", "Yes");
            // "No" pairs with "Yes" above. Both texts equal their keys.
            DefaultDictionary.Add("No", "No");

            // The key itself contains spaces; callers must pass this exact string.
            DefaultDictionary.Add("Unexpected SensorIntegrationTime Setup value", "Unexpected SensorIntegrationTime Setup value read from device");
        }


        /// <summary>
        /// Returns the text for Key. An entry in VariableDictionary wins over the default, even
        /// when its value is empty. A key found in neither table is written to the trace listeners
        /// with the prefix "0091" and a tab, and the method returns "XXX", so a missing key never
        /// throws at the call site. A null Key throws from ContainsKey before any fallback.
        /// </summary>
        public static string GetDictionaryEntry(string Key)
        {
            // The user table is checked first so that any translated entry replaces the built-in
            // English text.
            if (VariableDictionary.ContainsKey(Key))
                return VariableDictionary[Key];
            
            // The indexer throws KeyNotFoundException for an unknown key; the empty catch turns
            // that into the trace-and-placeholder path below. It also swallows any other exception
            // raised by the lookup.
            try
            {
                // If CreateDefaultDictionary has not run, DefaultDictionary is null and this
                // access throws NullReferenceException. The empty catch absorbs that as well, so
                // every key not in VariableDictionary then gives a trace line and "XXX". For
                // example, with the default table built and no override, the key "buttonOK"
                // returns "OK", while the key "foo" traces the line "0091", a tab, then "foo", and
                // returns "XXX".
                return DefaultDictionary[Key];
            }
            catch
            {
            }
           
            
            // The "0091" prefix and tab let missing-key lines be filtered out of the trace output.
            // Flush writes them out immediately.
            System.Diagnostics.Trace.WriteLine("0091\t" + Key);
            // Trace.WriteLine and Trace.Flush are marked conditional on the TRACE symbol, so a
            // build without it removes both calls and only the placeholder return is left. Misses
            // are not cached, so each lookup of the same unknown key writes another line.
            System.Diagnostics.Trace.Flush();
            // This visible placeholder marks texts that have no entry in either table.
            return "XXX";
        }

        /// <summary>
        /// True if either table has the key. This can be true even when GetDictionaryEntry would
        /// return an empty string. Both tables must be non-null.
        /// </summary>
        public static bool ContainsKey(string Key)
        {
            // The || operator short-circuits, so a key found in VariableDictionary returns true
            // without touching DefaultDictionary. A key missing there with DefaultDictionary still
            // null throws NullReferenceException here, because, unlike GetDictionaryEntry, this
            // method has no catch. A null Key throws ArgumentNullException from the first
            // ContainsKey.
            return VariableDictionary.ContainsKey(Key) || DefaultDictionary.ContainsKey(Key);
        }

        /// <summary>
        /// Second part of the default table, called only from CreateDefaultDictionary after the
        /// dictionary exists. A key that repeats one from the first part makes Add throw.
        /// </summary>
        private static void CreateDefaultDictionaryLiveMeas()
        {      
            // This batch runs part way through CreateDefaultDictionary, after "buttonItemHelp" and
            // before the EHP_ entries. Its keys are checked for duplicates against every entry
            // added before it and after it.
            DefaultDictionary.Add("labelStartDate", "Start Date");
            // The key mentions both time and frequency, but the default text names only time;
            // callers may override it through the user table.
            DefaultDictionary.Add("labelStartTimeOrFreq", "Start Time");
            // These single-word labels are literal keys. "labelInterval" is separate from the
            // Interval texts inside the placeholder strings of the main method.
            DefaultDictionary.Add("labelDuration", "Duration");
            DefaultDictionary.Add("labelInterval", "Interval");
            DefaultDictionary.Add("labelTimeScale", "Time Scale");
            DefaultDictionary.Add("labelDisplay", "Display");
            DefaultDictionary.Add("labelResultType", "Result Type");
            // The enum key "Result_Type" and the literal key "labelResultType" on the line before
            // store the same text. They are two entries and are overridden separately.
            DefaultDictionary.Add(teNBM.Result_Type.ToString(), "Result Type");
            DefaultDictionary.Add("labelAveragingTime", "Averaging Time");
            DefaultDictionary.Add("labelGeneralSettings", "General Settings");
            // "labelFrequencyCorrection" stores the same text as labelDSHeaderFreqCorr in the main
            // method, under a different key.
            DefaultDictionary.Add("labelFrequencyCorrection", "Correction Frequency");
            DefaultDictionary.Add("labelFrequency", "Frequency");
            DefaultDictionary.Add("labelAutoZeroInterval", "Auto Zero Interval");
            DefaultDictionary.Add("labelTimerCountdown", "Countdown");
            DefaultDictionary.Add("labelTimerRemaining", "Remaining");
            // The value is a full sentence with no token.
            DefaultDictionary.Add("labelTimerCountdownFixText", "All data stored in the currently open database");

            DefaultDictionary.Add("buttonStartTimeControlled", "Start Time Controlled Recording");
            DefaultDictionary.Add("buttonStartImmediately", "Start Recording Immediately");
            // The key "buttonStop" is distinct from buttonIndexStop, and its text is longer.
            DefaultDictionary.Add("buttonStop", "Stop Recording");

            // The value is a single sentence ending in "!".
            DefaultDictionary.Add("DurationIntervalValueConflictText", "Values for Duration and Interval are not corresponding and will be corrected!");
            DefaultDictionary.Add("DateTimeInPastText", "Date and Time is in the past.");
            DefaultDictionary.Add("NoChangeOfTimerModeText", "Recording is running. Hence, the Timer mode can't be changed.");
            DefaultDictionary.Add("MeasurementRunningText", "Measurement running");
            // The text has no final punctuation, like "Measurement running" on the line before.
            DefaultDictionary.Add("NoProbeConnectedText", "No Probe connected");

            // "TimerText" and "HistoryText" store the same texts as the enum keys "TIM" and "HRM"
            // but are separate keys, so an override of one does not reach the other.
            DefaultDictionary.Add("TimerText", "Timer");
            DefaultDictionary.Add("HistoryText", "History");
            // The key holds a hyphen and must be passed exactly as written.
            DefaultDictionary.Add("Live-MeasText", "Live Measurement");

            // The two pause tooltip keys store opposite labels, "Hold" and "Release", for one
            // control.
            DefaultDictionary.Add("PauseTooltypHoldText", "Hold");
            DefaultDictionary.Add("PauseTooltypLiveText", "Release");
            DefaultDictionary.Add("ResetTooltypText", "Clear");
            // This is the last Add of the whole build. Once it returns,
            // CreateDefaultDictionaryLiveMeas returns to CreateDefaultDictionary, which continues
            // with the EHP_ entries.
            DefaultDictionary.Add("ZeroTooltypText", "Zero");
        }
    }
}
