/*
 * Tests that parse device replies. Each test takes a command, gets its response object from
 * GetNewResponse (or builds the response directly), assigns a raw reply to RespString and reads
 * the parsed properties. The asserts follow directly after the assignment, so assigning RespString
 * is what fills them. Replies are plain text: comma-separated fields, quoted strings that may hold
 * commas, day.month.two-digit-year dates, and line breaks inside multi-line replies. Error cases
 * check that a reply is not marked as parsed and that ParseError fires. Setter cases check that a
 * command's TxString is the same text the matching reply parser reads back.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Text;
using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
    /// <summary>
    /// Device replies fed into the response classes, as the communication manager hands them on.
    /// </summary>
    public class DeviceCommunicationTests
    {
        /// <summary>
        /// A two-record history read-out: header fields, then per record a seconds timestamp, E
        /// overload and three values, H overload and three values. The timestamps differ by 60 s.
        /// The second one, 1614952110, is expected to come back as 13:48:30 of that day.
        /// </summary>
        const string DL_DATA = "2,05.03.21,14:07:30,HST_RM2,HRM,\"ICNIRP, 1998\",30,"
            + "1614952050,OVL_Not_Loaded,512,1024,1536,OVL_Not_Loaded,100,200,300,"
            + "1614952110,OVL_Over_Loaded,512,1024,1536,OVL_Not_Loaded,100,200,300";
        /// <summary>
        /// One probe part. The probe test expects its last four values, 1e6,1.0,1e9,1.1, to come
        /// back as calibration frequencies 1e6 and 1e9, with 1.1 as the second correction factor.
        /// </summary>
        const string PART = "1e6,2e10,40000,0,4.98E-06,-1.38E-05,-0.0123,0.0609,1.128,1.0,1.5,2,1e6,1.0,1e9,1.1";
        const string PROBE_DS = "90,4,\"B-133\",\"AD5 8953\",\"19XY86\",04.07.13,\"DATE(04.07.13, 07:48:22)\",NO,\"Kein Labor\",E," + PART + ",H," + PART;

        /// <summary>
        /// The cast to T throws if the command produces a different response class. So every call
        /// also checks which response type a command is paired with.
        /// </summary>
        static T Feed<T>(CCommand cmd, string reply) where T : CResponse
        {
            T resp = (T)cmd.GetNewResponse();
            resp.RespString = reply;
            return resp;
        }

        /// <summary>
        /// Used for response classes built directly with null arguments, whose replies no command
        /// in these tests produces.
        /// </summary>
        static T Feed<T>(T resp, string reply) where T : CResponse
        {
            resp.RespString = reply;
            return resp;
        }

        [Fact]
        public void DataloggerReadOut_IndexAndDataset()
        {
            Assert.Equal(87.5f, Feed<CSingleResp>(new CGetDLFreeMemCmd(), "87.5").rParam01);
            Assert.Equal(3, Feed<CIntegerResp>(new CGetDLNumberCmd(), "3").nParam01);

            CDLInfoResp info = Feed<CDLInfoResp>(new CGetDLInfoCmdRM2(), "3,05.03.21,14:07:30,HST_RM2,COMMENT");
            Assert.True(info.SuccessfullyParsed);
            Assert.False(info.IsDatasetCorrupt);
            Assert.Equal(teNBM.HRM, info.DatasetType);
            Assert.Equal(teNBM.COMMENT, info.VoiceCommentAvailable);
            Assert.Equal(new DateTime(2021, 3, 5, 14, 7, 30), info.StoringDateTime);

            CDLIntervalRespRM2 ext = Feed<CDLIntervalRespRM2>(new CGetDLInfoExtCmdRM2(), "60,2,40");
            Assert.Equal(140.0, ext.GetDuration(3));

            CDLDatasetRespRM2 data = Feed<CDLDatasetRespRM2>(new CGetDLDataCmdRM2(), DL_DATA);
            Assert.True(data.SuccessfullyParsed);
            CDatasetHeaderHST_RM2 header = (CDatasetHeaderHST_RM2)data.Dataset.DatasetHeader;
            Assert.Equal("ICNIRP, 1998", header.StandardName);
            Assert.Equal(60, header.HistoryTimeScale);
            // The duration of 60.0 equals the 60-second gap between the two record timestamps.
            Assert.Equal(60.0, header.Duration);
            CSubDatasetHST_RM2 sub = (CSubDatasetHST_RM2)data.Dataset.SubDatasets[1];
            Assert.Equal(teNBM.OVL_Over_Loaded, sub.OverloadE);
            Assert.Equal(10f, sub.RssE_Avg);
            Assert.Equal(new DateTime(2021, 3, 5, 13, 48, 30), sub.TimeStamp);
        }

        /// <summary>
        /// Only 408 marks corruption: as the whole reply, or as a line after a cut-off reply. In
        /// the ext case, 1408 inside a normal reply is not a marker and is read as LastSegment.
        /// </summary>
        [Theory]
        [InlineData("info", "408", true)]
        [InlineData("ext", "408", true)]
        [InlineData("ext", "60,1,1408", false)]
        [InlineData("data", "2,05.03.21,14:07:30,HST_RM2\r408", true)]
        [InlineData("data", DL_DATA, false)]
        [InlineData("voice", "4,00 7F\r408", true)]
        public void CorruptMarker_OnlyTheCode408(string kind, string reply, bool corrupt)
        {
            switch (kind)
            {
                case "info": Assert.Equal(corrupt, Feed<CDLInfoResp>(new CGetDLInfoCmdRM2(), reply).IsDatasetCorrupt); break;
                case "ext":
                    CDLIntervalRespRM2 ext = Feed<CDLIntervalRespRM2>(new CGetDLInfoExtCmdRM2(), reply);
                    Assert.Equal(corrupt, ext.IsDatasetCorrupt);
                    if (!corrupt) Assert.Equal(1408, ext.LastSegment);
                    break;
                case "data": Assert.Equal(corrupt, Feed<CDLDatasetRespRM2>(new CGetDLDataCmdRM2(), reply).IsDatasetCorrupt); break;
                case "voice": Assert.Equal(corrupt, Feed<CDLVoiceResp>(new CGetDLVoiceCmd(), reply).IsVoiceCorrupt); break;
            }
        }

        /// <summary>
        /// Each reply is broken in one way. A count of 3 with two records, a type name other than
        /// HST_RM2, a cut-off reply, a probe part with too few values, a field value the parser
        /// does not accept, an impossible day 31.02, a voice count of 4 with two bytes, a
        /// screenshot too short for a bitmap, and a non-numeric error code.
        /// </summary>
        [Theory]
        [InlineData("data", "3,05.03.21,14:07:30,HST_RM2,HRM,\"x\",30,1614952050,OVL_Not_Loaded,1,2,3,OVL_Not_Loaded,1,2,3,1614952110,OVL_Not_Loaded,1,2,3,OVL_Not_Loaded,1,2,3")]
        [InlineData("data", "2,05.03.21,14:07:30,NOR_RM2,HRM,\"x\",30,0,0")]
        [InlineData("data", "2,05.03.21")]
        [InlineData("probe", "90,4,\"B-133\",\"AD5\",\"19XY86\",04.07.13,x,NO,\"Lab\",E,1e6")]
        [InlineData("probe", "90,4")]
        [InlineData("info", "3,05.03.21,14:07:30,HST_RM2,YES")]
        [InlineData("info", "3,31.02.21,14:07:30,HST_RM2,COMMENT")]
        [InlineData("device", "\"RADMAN2\",\"A-1\",\"P\",RM2,1.4.0,05.03.24")]
        [InlineData("probeinfo", "\"RM2-E\",\"B-1\",04.07.23,04.07.25,E,1e6,x,0,0,NO,\"S\"")]
        [InlineData("voice", "4,00 7F")]
        [InlineData("screen", "424D")]
        [InlineData("error", "OK")]
        public void ParseError_IsReportedAndNotParsed(string kind, string reply)
        {
            int nErrors = 0;
            CResponse resp;
            // Each case supplies its own success check, because CScreenshotResp has no flag and
            // counts as parsed only when BitmapStream is set.
            Func<bool> parsed;
            switch (kind)
            {
                case "data": CDLDatasetRespRM2 d = Feed<CDLDatasetRespRM2>(new CGetDLDataCmdRM2(), reply); resp = d; parsed = () => d.SuccessfullyParsed; break;
                case "probe": CProbeDataRespRM2 p = Feed<CProbeDataRespRM2>(new CGetProbeDataCmdRM2(), reply); resp = p; parsed = () => p.SuccessfullyParsed; break;
                case "info": CDLInfoResp i = Feed<CDLInfoResp>(new CGetDLInfoCmdRM2(), reply); resp = i; parsed = () => i.SuccessfullyParsed; break;
                case "device": CDeviceInfoRespRM2 dv = Feed<CDeviceInfoRespRM2>(new CGetDeviceInfoCmdRM2(), reply); resp = dv; parsed = () => dv.SuccessfullyParsed; break;
                case "probeinfo": CProbeInfoRespRM2 pi = Feed<CProbeInfoRespRM2>(new CGetProbeInfoCmdRM2(), reply); resp = pi; parsed = () => pi.SuccessfullyParsed; break;
                case "voice": CDLVoiceResp v = Feed<CDLVoiceResp>(new CGetDLVoiceCmd(), reply); resp = v; parsed = () => v.SuccessfullyParsed; break;
                case "screen": CScreenshotResp s = Feed<CScreenshotResp>(new CGetScreenshotCmd(), reply); resp = s; parsed = () => s.BitmapStream != null; break;
                // For the error-code response, the parse counts as failed only when
                // SuccessfullyParsed is false and the code is 499, the value a non-numeric reply
                // yields.
                default: CErrorCodeResp e = Feed<CErrorCodeResp>(new CRestoreDefaultsCmd(), reply); resp = e; parsed = () => e.SuccessfullyParsed || e.ErrorCode != 499; break;
            }
            resp.ParseError += () => nErrors++;
            // The case passes only if the reply is not marked as parsed and ParseError was raised
            // at least once.
            Assert.False(parsed());
            Assert.True(nErrors > 0);
        }

        [Fact]
        public void VoiceAndScreenshot_HexTextWithLineBreaksBecomeStreams()
        {
            // The stream starts with RIFF, and the data follows a 44-byte WAV header. The expected
            // bytes after it, 80 FF 00 7F, put the line after the break ahead of the line before
            // it.
            CDLVoiceResp voice = Feed<CDLVoiceResp>(new CGetDLVoiceCmd(), "4,00 7F\r80 FF");
            byte[] wav = voice.VoiceStream.ToArray();
            Assert.Equal("RIFF", Encoding.ASCII.GetString(wav, 0, 4));
            Assert.Equal(new byte[] { 0x80, 0xFF, 0x00, 0x7F }, wav.Skip(44).ToArray());

            // a 1-bpp 128x64 BMP of the NBM-520 display: 62 header bytes and 1024 pixel bytes
            byte[] bmp = new byte[1086];
            // These offsets follow the BMP layout: file size at 2, pixel-data offset at 10,
            // info-header size 40 at 14, width at 18, height at 22, planes at 26, bits per pixel
            // at 28. The 62-byte offset is 14 + 40 + two 4-byte palette entries. The 1024 pixel
            // bytes are 64 rows of 128 / 8 = 16 bytes.
            bmp[0] = (byte)'B'; bmp[1] = (byte)'M';
            BitConverter.GetBytes(1086).CopyTo(bmp, 2);
            BitConverter.GetBytes(62).CopyTo(bmp, 10);
            BitConverter.GetBytes(40).CopyTo(bmp, 14);
            BitConverter.GetBytes(128).CopyTo(bmp, 18);
            BitConverter.GetBytes(64).CopyTo(bmp, 22);
            bmp[26] = 1; bmp[28] = 1;
            // The second palette entry, at 58, is set to white. The first stays black.
            bmp[58] = bmp[59] = bmp[60] = 0xFF;
            StringBuilder hex = new StringBuilder();
            for (int i = 0; i < bmp.Length; i++)
                hex.Append(bmp[i].ToString("X2")).Append(i % 32 == 31 ? "\r" : " ");
            CScreenshotResp screen = Feed<CScreenshotResp>(new CGetScreenshotCmd(), hex.ToString());
            // The stream must be rewound to 0. Image.FromStream reads from the current position
            // and would fail on a stream left at its end.
            Assert.Equal(0, screen.BitmapStream.Position);
            using (Image img = Image.FromStream(screen.BitmapStream))
                Assert.Equal(new Size(128, 64), img.Size);
        }

        [Theory]
        [InlineData("0", 0)]
        [InlineData("412\r", 412)]
        [InlineData("abc", 499)]
        public void ErrorCode_WholeReplyIsTheCode(string reply, int code)
        {
            // The whole reply is the code. A trailing line break is allowed, and non-numeric text
            // gives 499.
            Assert.Equal(code, Feed<CErrorCodeResp>(new CSetAlarmThrLCmd(), reply).ErrorCode);
        }

        [Fact]
        public void ProbeData_TwoPartsOrDefaults()
        {
            CProbeDataRespRM2 probe = Feed<CProbeDataRespRM2>(new CGetProbeDataCmdRM2(), PROBE_DS);
            Assert.True(probe.SuccessfullyParsed);
            Assert.Equal(new double[] { 1e6, 1e9 }, probe.ProbePartA.CalibrationFreqs);
            Assert.Equal(1.1f, probe.ProbePartA.CorrectionFactors[1]);
            Assert.Equal(1.5f, probe.ProbePartA.kAvg);

            // A probe header with no part data still parses, and the part falls back to a default
            // with three calibration frequencies.
            probe = Feed<CProbeDataRespRM2>(new CGetProbeDataCmdRM2(), "0,4,\"-\",\"-\",\"-\",01.01.13,x,NO,\"-\"");
            Assert.True(probe.SuccessfullyParsed);
            Assert.Equal(3, probe.ProbePartA.CalibrationFreqs.Length);
        }

        [Fact]
        public void DeviceAndProbeInfo_QuotedFieldsDatesAndOptions()
        {
            // The quoted part number keeps its comma as one field. The dates are read as
            // day.month.two-digit year. The trailing quoted fields become the Options array.
            CDeviceInfoRespRM2 dev = Feed<CDeviceInfoRespRM2>(new CGetDeviceInfoCmdRM2(),
                "\"RADMAN2\",\"A-0012\",\"2245/90, 01\",RM2,1.4.0,05.03.24,05.03.26,\"LOGGER\",\"GPS\"");
            Assert.Equal("2245/90, 01", dev.PartNumber);
            Assert.Equal(EnumDeviceTypes.RM2, dev.DeviceType);
            Assert.Equal(new Version(1, 4, 0), dev.FirmwareVersionDevice);
            Assert.Equal(new DateTime(2026, 3, 5), dev.CalibrationDueDate);
            Assert.Equal(new[] { "LOGGER", "GPS" }, dev.Options);

            CProbeInfoRespRM2 probe = Feed<CProbeInfoRespRM2>(new CGetProbeInfoCmdRM2(),
                "\"---\",\"B-0345\",04.07.23,04.07.25,E_H,1E6,4E10,0,0,YES,\"ICNIRP, 1998\"");
            Assert.Equal("---", probe.ProductName);
            Assert.Equal(teNBM.E_H, probe.FieldType);
            Assert.Equal(4e10f, probe.UpperFrequencyLimitA);
            Assert.Equal(teNBM.YES, probe.Shaped);
            Assert.Equal("ICNIRP, 1998", probe.StandardName);
        }

        /// <summary>
        /// The leading space and trailing line break are trimmed from the text. Text that is not a
        /// teNBM name, such as PULSE, gives UNDEFINED.
        /// </summary>
        [Theory]
        [InlineData(" PULSE\r", "PULSE", teNBM.UNDEFINED)]
        [InlineData("ALARM_SHAPED", "ALARM_SHAPED", teNBM.ALARM_SHAPED)]
        [InlineData("SPHERICAL\r", "SPHERICAL", teNBM.SPHERICAL)]
        public void StringReply_TrimmedTextAndEnumName(string reply, string text, teNBM e)
        {
            CStringResp resp = Feed<CStringResp>(new CGetAlarmCmd(), reply);
            Assert.Equal(text, resp.StringParam01);
            Assert.Equal(e, resp.eParam01);
        }

        /// <summary>
        /// OFF reads as -1 and PERMANENT as int.MaxValue. An unreadable reply also gives -1.
        /// </summary>
        [Theory]
        [InlineData("OFF", -1)]
        [InlineData("PERMANENT", int.MaxValue)]
        [InlineData("30", 30)]
        [InlineData("x", -1)]
        public void EnumIntReply_OffPermanentOrNumber(string reply, int value)
        {
            CGetAutoLightCmd cmd = new CGetAutoLightCmd();
            cmd.EnumIntMode = true;
            Assert.Equal(value, Feed<CEnumIntResp>(cmd, reply).Param01);
        }

        [Theory]
        [InlineData(-1, "AUTO_LIGHT OFF")]
        [InlineData(int.MaxValue, "AUTO_LIGHT PERMANENT")]
        [InlineData(10, "AUTO_LIGHT 10")]
        public void EnumIntSetter_SendsWhatTheReplyParserReads(int value, string tx)
        {
            CSetAutoLightCmd cmd = new CSetAutoLightCmd();
            cmd.EnumIntMode = true;
            cmd.nAutoLight = value;
            Assert.Equal(tx, cmd.TxString);
        }

        /// <summary>
        /// Only the first comma field counts: W/m^2,1 still gives W_m2, and " 12,x" gives 12
        /// despite its leading space.
        /// </summary>
        [Theory]
        [InlineData("V/m", teNBM.V_m)]
        [InlineData("W/m^2,1", teNBM.W_m2)]
        public void FirstField_UnitTextAndInteger(string reply, teNBM unit)
        {
            CGetResultUnitCmd cmd = new CGetResultUnitCmd();
            cmd.EnumMode = true;
            Assert.Equal(unit, Feed<CEnumResp>(cmd, reply).eParam01);
            Assert.Equal(12, Feed<CIntegerResp>(new CGetAlarmThrHCmd(), " 12,x").nParam01);
        }

        [Fact]
        public void Measurement_SampleFlagsAndValues()
        {
            CMeasurementCIBResp meas = Feed<CMeasurementCIBResp>(new CGetMeasurementCIBCmd(), "1.5,0.25,0,NO,NBM_ZERO_FINISHED,87");
            Assert.Equal(0.25, meas.Result2);
            Assert.Equal(teNBM.NBM_ZERO_FINISHED, meas.ZeroFlag);
            Assert.Equal(87, meas.BatteryCap);
            // With the zero flag and battery fields missing, the four-field reply is refused.
            Assert.False(Feed<CMeasurementCIBResp>(new CGetMeasurementCIBCmd(), "1.5,0.25,0,NO").SuccessfullyParsed);
        }

        [Fact]
        public void UnsentReplies_ParseAsWritten()
        {
            CStandardSelectedResp stnd = Feed<CStandardSelectedResp>(new CGetEHPStandardSelectedCmd(), "2,\"ICNIRP, 1998\"");
            Assert.Equal(2, stnd.Index);
            Assert.Equal("ICNIRP, 1998", stnd.StandardName);
            Assert.Equal("LOCAL, 1", Feed(new CSuLabelResp(null, null), "\"LOCAL, 1\"").SuLabel);
            Assert.Equal(CDeviceOptionResp.teState.LOCKED, Feed(new CDeviceOptionResp(null, null), "LOCKED,\"GPS\"").State);
            Assert.Equal(new Version(1, 23, 0), Feed(new CBootloaderResp(null, null), "BL1,NBM,V1.23").FirmwareUpdaterVersion);
            Assert.False(Feed(new CBootloaderResp(null, null), "MAYBE,NBM,V1.23").SuccessfullyParsed);
            CCheckVersionsResp ver = Feed(new CCheckVersionsResp(null, null), "OK,V1.0,FAIL,V1.1,OK,V2.05");
            Assert.True(ver.IsFirmwareOK && !ver.IsFWUpdater2OK);
            // In V2.05 the minor part 05 is read as the number 5, giving 2.5.0.
            Assert.Equal(new Version(2, 5, 0), ver.FirmwareVersionRead);
            Assert.True(Feed(new CCheckVersionsResp(null, null), "400").WasCommandUnknown);
            Assert.Equal("BB60A", Feed(new CGetFWPartNumberResp(null, null), " BB60A\r").FWPartNumber);
            Assert.Equal(new DateTime(2021, 3, 5), Feed(new CDateResp(null, null), "05.03.21").DateParam01);
            // An hour of 25 comes back as 01:00 on the fixed base day, not on the following day.
            Assert.Equal(new DateTime(2000, 1, 1, 1, 0, 0), Feed(new CTimeResp(null, null), "25:00:00").TimeParam01);
            Assert.Equal(0.125, Feed(new CDoubleResp(null, null), "0.125").dParam01);
            CStandardResp std = Feed(new CStandardResp(null, null), "\"ICNIRP\",1,1,1e6,61,0,1,1,1e6,0.16,0");
            Assert.True(std.SuccessfullyParsed);
            Assert.Equal("ICNIRP", std.Standard.StandardName);
            Assert.False(Feed<CSetupBlockResp>(new CGetSetup50FBlockCmd(), "1,2,\"UNIT\",\"V/m\"").SuccessfullyParsed);
            // This reply differs from the accepted standard reply only in its third field, 3
            // instead of 1, and that alone makes it fail.
            Assert.False(Feed(new CStandardResp(null, null), "\"ICNIRP\",1,3,1e6,61,0,1,1,1e6,0.16,0").SuccessfullyParsed);
        }
    }
}
