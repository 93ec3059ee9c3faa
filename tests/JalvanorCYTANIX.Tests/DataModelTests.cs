/*
 * Round-trip tests for the dataset and setup data model. Datasets are built in memory by Header
 * and Rm2History, turned into bytes by Write and back into objects by Read. Each round-trip test
 * writes the read-back dataset again and compares those bytes with the first write, so any field
 * the reader drops or misplaces shows up as a byte difference. Setups go through SaveAndLoad,
 * which writes them to a temporary file with CSetupSet.SaveSetups, loads them with LoadSetups and
 * checks the firmware version on the way. The remaining tests cover the MD5 hash, refusal of an
 * unknown header type, header copies, file-name prefixes and the factory setup files.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Setup.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
    /// <summary>
    /// Datasets written and read back through their own serialization, setups through .nbc files.
    /// </summary>
    public class DataModelTests
    {
        /// <summary>
        /// Fills the fields that every header type shares. The new() constraint lets this one
        /// helper build any concrete header class that the tests pass as T.
        /// </summary>
        static T Header<T>(teNBM FineType) where T : CDatasetHeader, new()
        {
            T dsh = new T();
            dsh.DatasetFineType = FineType;
            dsh.DeviceProductName = "RADMAN2"; dsh.PartNumber = "2280/01"; dsh.DeviceSerialNumber = "A-0001";
            dsh.ProbeProductName = "RM2"; dsh.ProbeSerialNumber = "P-1"; dsh.StandardName = "ICNIRP, 1998"; dsh.AutoZeroInterval = "";
            // A fixed storing time, not the current one, means two calls build equal headers. The
            // MD5 test depends on that.
            dsh.StoringDateTime = new DateTime(2021, 3, 5, 14, 7, 30);
            return dsh;
        }

        /// <summary>
        /// Returns exactly what the dataset's own WriteToStream produced. The round-trip tests call
        /// it once on the built dataset and once on the read-back one.
        /// </summary>
        static byte[] Write(CDataset ds)
        {
            MemoryStream ms = new MemoryStream();
            ds.WriteToStream(new BinaryWriter(ms));
            return ms.ToArray();
        }

        static CDataset Read(byte[] data)
        {
            // The test at the header-type check expects ReadFromStream to rebuild the concrete
            // header class found in the stream, and to throw InvalidDataException when it cannot.
            return CDataset.ReadFromStream(new BinaryReader(new MemoryStream(data)));
        }

        static CDataset Rm2History()
        {
            CDatasetHeaderHST_RM2 dsh = Header<CDatasetHeaderHST_RM2>(teNBM.R1);
            dsh.DeviceType = EnumDeviceTypes.XT; dsh.SampleRate = 1; dsh.AvgTime = 30; dsh.HistoryTimeScale = 60; dsh.TimeProgressCurrentSegment = 30;
            List<CSubDataset> subs = new List<CSubDataset>();
            // Builds two records spaced by the 30-second AvgTime. RssE_Avg is 10 + i, so the
            // record at index 1 carries 11, which the round-trip test looks for.
            for (int i = 0; i < 2; i++)
                subs.Add(new CSubDatasetHST_RM2 { TimeStamp = new DateTime(2021, 3, 5, 14, 7, 30).AddSeconds(30 * i), OverloadE = teNBM.OVL_E_Over_Loaded,
                    OverloadH = teNBM.OVL_Not_Loaded, RssE_Min = 5, RssE_Avg = 10 + i, RssE_Max = 15, RssH_Min = 0.5f, RssH_Avg = 1, RssH_Max = 1.5f });
            // Text comment, address and voice comment sit beside the header and records. The MD5
            // test relies on this split: changing the text comment leaves the hash unchanged.
            return new CDataset(dsh, subs) { TextComment = "kitchen", Address = "Main St 1", VoiceComment = new MemoryStream(new byte[] { 0x52, 0x49, 0x46, 0x46, 7 }) };
        }

        [Fact]
        public void Rm2HistoryDatasetReadsBackEqual()
        {
            byte[] data = Write(Rm2History());
            CDataset ds = Read(data);

            // Equal bytes from a second write cover every serialized field at once. The asserts
            // below then check that chosen values land in the right properties, not just somewhere
            // in the stream.
            Assert.Equal(data, Write(ds));
            CDatasetHeaderHST_RM2 dsh = Assert.IsType<CDatasetHeaderHST_RM2>(ds.DatasetHeader);
            Assert.Equal(EnumDeviceTypes.XT, dsh.DeviceType);
            Assert.Equal(30, dsh.TimeProgressCurrentSegment);
            Assert.Equal(2, ds.CountSubDataset);
            // The cast only succeeds because the reader rebuilt the records as CSubDatasetHST_RM2.
            // The value 11 comes from the record with i = 1.
            Assert.Equal(11f, ((CSubDatasetHST_RM2)ds.SubDatasets[1]).RssE_Avg);
            Assert.Equal("kitchen", ds.TextComment);
            Assert.Equal("Main St 1", ds.Address);
            Assert.Equal(new byte[] { 0x52, 0x49, 0x46, 0x46, 7 }, ds.VoiceComment.ToArray());
        }

        [Fact]
        public void ConditionalC1DatasetReadsBackEqual()
        {
            // A conditional C1 dataset with one record and nothing attached. It shows that a
            // dataset written without a voice comment reads back with VoiceComment null.
            CDatasetHeaderCON dsh = Header<CDatasetHeaderCON>(teNBM.C1);
            dsh.StoreRange = teNBM.CConstStoreMode_Range; dsh.UpperThreshold = 6;
            List<CSubDataset> subs = new List<CSubDataset> {
                new CSubDatasetC1 { Rss = 7.5f, StoringTime = 12, ConditionFlag = teNBM.CO_First_Value_In_View, GPSLatitude = 48.1, GPSFlag = teNBM.OK } };
            byte[] data = Write(new CDataset(dsh, subs));

            CDataset ds = Read(data);

            Assert.Equal(data, Write(ds));
            CSubDatasetC1 sds = Assert.IsType<CSubDatasetC1>(ds.SubDatasets[0]);
            Assert.Equal(teNBM.CO_First_Value_In_View, sds.ConditionFlag);
            Assert.Equal(48.1, sds.GPSLatitude);
            Assert.Null(ds.VoiceComment);
        }

        [Fact]
        public void Md5OfADatasetIgnoresWhatTheUserAttached()
        {
            // Both datasets come from the same builder, so they differ only in the changes made
            // next.
            CDataset ds1 = Rm2History(), ds2 = Rm2History();
            ds2.TextComment = "other"; ds2.AddImage(new byte[] { 1, 2 });
            Assert.Equal(ds1.MD5Hash128Bit, ds2.MD5Hash128Bit);

            ((CSubDatasetHST_RM2)ds2.SubDatasets[0]).RssE_Max = 16;
            // Changing a measured value inside a record does change the hash, so the hash covers
            // record data but not the attachments.
            Assert.NotEqual(ds1.MD5Hash128Bit, ds2.MD5Hash128Bit);
        }

        [Fact]
        public void AStreamOfAnUnknownHeaderTypeIsRefused()
        {
            byte[] data = Write(Rm2History());
            // The reader must reject the altered stream with InvalidDataException, instead of
            // building some header or returning null.
            System.Text.Encoding.ASCII.GetBytes("MIN").CopyTo(data, 1);  // a teNBM name, but no dataset type
            Assert.Throws<InvalidDataException>(() => Read(data));
        }

        [Fact]
        public void ASpectrumHeaderCopyKeepsTheFrequencyResolution()
        {
            CDatasetHeaderLFS lfs = new CDatasetHeaderLFS();
            // CopyDatasetHeader copies from its first argument into its second. The asserts show
            // that the spectrum-only fields survive the copy for both the LFS and the LFST header.
            CDatasetHeaderLFS.CopyDatasetHeader(new CDatasetHeaderLFS { FrequResolution = 0.5, FirstValidBinOfSpectrum = 3 }, lfs);
            CDatasetHeaderLFST lfst = new CDatasetHeaderLFST();
            CDatasetHeaderLFST.CopyDatasetHeader(new CDatasetHeaderLFST { FrequResolution = 2.5 }, lfst);
            Assert.Equal(0.5, lfs.FrequResolution);
            Assert.Equal(3, lfs.FirstValidBinOfSpectrum);
            Assert.Equal(2.5, lfst.FrequResolution);
        }

        /// <summary>
        /// Writes to a fresh temporary file and deletes it after loading. The device type read from
        /// the file is passed back so the caller can check it.
        /// </summary>
        static CSetup[] SaveAndLoad(CSetup[] setups, bool device510, out string deviceType)
        {
            string path = Path.GetTempFileName();
            CSetupSet.SaveSetups(path, setups, device510, new Version(1, 2, 3));
            Version fw;
            CSetup[] loaded = CSetupSet.LoadSetups(path, out fw, out deviceType);
            File.Delete(path);
            // Saved as 1.2.3, the version loads with four parts. Version(1, 2, 3) has a Revision
            // of -1 and would not equal Version(1, 2, 3, 0).
            Assert.Equal(new Version(1, 2, 3, 0), fw);
            return loaded;
        }

        [Fact]
        public void Rm2SetupReadsBackEqual()
        {
            CSetupRM2 su = new CSetupRM2 { AlarmThrL = 9, AlarmThrH = 19, AlarmMode = 2, LogRate = 60, SensorIntegrationTime = 1 };
            string deviceType;
            // The second slot is marked csNoSetup. The loader returns an array typed CSetupRM2[],
            // not just CSetup[], and with device510 false it reports the RM2 device type.
            CSetupRM2 back = Assert.IsType<CSetupRM2[]>(SaveAndLoad(new CSetupRM2[] { su, new CSetupRM2 { SetupAssignment = teNBM.csNoSetup } }, false, out deviceType))[0];
            Assert.Equal("RADMAN2", deviceType);
            Assert.Equal(new[] { 9, 19, 2, 60, 1 }, new[] { back.AlarmThrL, back.AlarmThrH, back.AlarmMode, back.LogRate, back.SensorIntegrationTime });
        }

        [Fact]
        public void Nbm520SetupReadsBackEqualAndEmptySlotsStayEmpty()
        {
            // AutoLightOff and AutoPowerOff use int.MaxValue and -1, the two values the auto-light
            // command sends as PERMANENT and OFF.
            CSetup520 su = new CSetup520 { AveragingTime = 360, Unit = teNBM.A_m, AlarmFunction = teNBM.ALARM_SHAPED, AlarmThresholdNormal = 60,
                AlarmThresholdShaped = 18, AutoLightOff = int.MaxValue, AutoPowerOff = -1, AutoZeroInterval = 15, SpatialAvgMode = teNBM.PEAK };
            string deviceType;
            // With device510 true, the file reports the 510 device type even though the setups are
            // CSetup520 objects.
            CSetup[] back = SaveAndLoad(new CSetup520[] { su, new CSetup520 { SetupAssignment = teNBM.csNoSetup, AveragingTime = 5 } }, true, out deviceType);

            Assert.Equal("NIM-510", deviceType);
            CSetup520 b = Assert.IsType<CSetup520[]>(back)[0];
            Assert.Equal(new object[] { 360, teNBM.A_m, teNBM.ALARM_SHAPED, 60, 18, int.MaxValue, -1, 15, teNBM.PEAK },
                new object[] { b.AveragingTime, b.Unit, b.AlarmFunction, b.AlarmThresholdNormal, b.AlarmThresholdShaped, b.AutoLightOff, b.AutoPowerOff, b.AutoZeroInterval, b.SpatialAvgMode });
            Assert.Equal(teNBM.csNoSetup, back[1].SetupAssignment);
            // The empty slot was given AveragingTime 5 but reads back 0, so a csNoSetup slot keeps
            // no values.
            Assert.Equal(0, ((CSetup520)back[1]).AveragingTime);
        }

        [Fact]
        public void Nbm550SetupKeepsItsCommandsInOrder()
        {
            CSetup550 su = new CSetup550();
            // UNIT is set twice. The count of 2 shows the second call replaces the entry instead
            // of appending one, and index 0 shows it keeps its first position with the new value
            // A/m.
            su.SetValue("UNIT", "V/m"); su.SetValue("AVG", "6"); su.SetValue("UNIT", "A/m");
            string deviceType, cmd, value;
            CSetup550 back = Assert.IsType<CSetup550[]>(SaveAndLoad(new CSetup550[] { su }, false, out deviceType))[0];

            Assert.Equal(2, back.GetSetupLength(CSetup550Version.teReadWritePos.eREAD_WRITE_DATA));
            back.GetValue(0, out cmd, out value);
            Assert.Equal("UNIT=A/m", cmd + "=" + value);
        }

        [Theory]
        [InlineData("a.nbc", "520_a.nbc")]
        [InlineData("520_a.nbc", "520_a.nbc")]
        public void TheProductPrefixIsPutBeforeTheFileNameOnce(string name, string expected)
        {
            string dir = Path.GetTempPath();
            // The prefix goes in front of the file name inside its directory. A name that already
            // starts with the prefix is returned unchanged, so the prefix is never doubled.
            Assert.Equal(Path.Combine(dir, expected), CSetupSet.InsertProductNameInPath(Path.Combine(dir, name), "520_"));
        }

        [Theory]
        [InlineData("520_FactorySetup.nbc", "NBM-520")]
        [InlineData("510_FactorySetup.nbc", "NIM-510")]
        [InlineData("RM2_FactorySetup.nbc", "RADMAN2")]
        public void FactorySetupsBesideTheProgramLoad(string file, string device)
        {
            Version fw;
            string deviceType;
            // Reads each factory setup file from the test program's base directory. Each file must
            // hold exactly one setup, and that setup must be marked csSetupFree.
            CSetup[] setups = CSetupSet.LoadSetups(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file), out fw, out deviceType);
            Assert.Equal(device, deviceType);
            Assert.Equal(teNBM.csSetupFree, Assert.Single(setups).SetupAssignment);
        }
    }
}
