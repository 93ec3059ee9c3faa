// Stand-in for the field meter (an RM2, an NBM-520 or an NBM-550) at the far end of its serial line.
// It runs on the far end of a pseudo-terminal pair made by socat (start-meter.sh) and answers each
// command line of the program from its own state: the datalogger memory loaded from a data file, the
// setups, the remote state, a field strength that changes over time and a display drawn from them.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace Jalvanor.Stubs.Meter
{
    /// <summary>One dataset of the datalogger memory; a record holds the eight fields after its time stamp.</summary>
    public class CStoredDataset
    {
        public DateTime StoringDateTime;
        public string FineType;
        public string StandardName;
        public int AvgTime;
        public int Interval;
        public byte[] Voice;
        public List<string[]> Records = new List<string[]>();
    }

    /// <summary>
    /// Plays one meter. Lines from the program end with LF (a CR before it is dropped); each reply
    /// goes back as one line ended by CR LF, long hex payloads broken into lines by bare CRs.
    /// </summary>
    public class CMeter
    {
        #region Private member
        private const int m_nMemoryRecords = 2000;
        private static readonly CultureInfo m_Inv = CultureInfo.InvariantCulture;
        private static readonly Dictionary<string, string[]> m_dictIdentity = new Dictionary<string, string[]>
        {
            // device info, probe info, field types of the probe's two parts
            { "RM2", new[] { "\"RADMAN2\",\"A-0012\",\"2245/90/01\",RM2,1.4.0,05.03.23,05.03.25,\"LOGGER\"",
                "\"RM2-EH\",\"B-0345\",04.07.23,04.07.25,E_H,1E6,4E10,1E6,1E9,NO,\"ICNIRP 1998\"", "E", "H" } },
            { "NBM-520", new[] { "\"NBM-520\",\"B-0231\",\"2401/01\",NBM,2.3.0,12.01.26,12.01.28",
                "\"EF0391\",\"C-0077\",10.01.26,10.01.28,E,1E5,3E9,0,0,NO,\"---\"", "E", "E" } },
            { "NBM-550", new[] { "\"NBM-550\",\"D-1050\",\"2402/01\",NBM,3.1.2,20.02.26,20.02.28,\"GPS\"",
                "\"EF1891\",\"C-0415\",18.02.26,18.02.28,E,1E5,1.8E10,0,0,YES,\"ICNIRP 1998\"", "E", "E" } },
        };

        private readonly string m_strDevice;
        private readonly List<CStoredDataset> m_lstDatasets = new List<CStoredDataset>();
        private readonly Dictionary<string, string> m_dictSetup = new Dictionary<string, string>();
        private readonly DateTime m_dtStart = DateTime.Now;
        private bool m_fRemote;
        private bool m_fZeroFinished;
        private double m_rdZeroOffset = 0.04;
        #endregion

        public CMeter(string strDevice, string strDataFile)
        {
            if (!m_dictIdentity.ContainsKey(strDevice))
                throw new ArgumentException("device must be RM2, NBM-520 or NBM-550");
            m_strDevice = strDevice;
            RestoreDefaults();
            if (strDataFile != null)
                Load(strDataFile);
        }

        /// <summary>Arguments: RM2|NBM-520|NBM-550, the far end of the pty pair, the data file (optional).
        /// A line "local" on stdin plays the user leaving remote mode at the meter's keys.</summary>
        public static void Main(string[] args)
        {
            CMeter meter = new CMeter(args[0], args.Length > 2 ? args[2] : null);
            new Thread(meter.ReadConsole) { IsBackground = true }.Start();
            meter.Serve(args[1]);
        }

        #region Private methods
        private void ReadConsole()
        {
            string strLine;
            while ((strLine = Console.ReadLine()) != null)
                if (strLine.Trim() == "local")
                    lock (this)
                        m_fRemote = false;
        }

        private void Serve(string strPort)
        {
            using (FileStream fsIn = new FileStream(strPort, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1))
            using (FileStream fsOut = new FileStream(strPort, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1))
            {
                Console.WriteLine(m_strDevice + " ready on " + strPort);
                StringBuilder sbLine = new StringBuilder();
                int nByte;
                while ((nByte = fsIn.ReadByte()) >= 0)
                {
                    if (nByte != '\n')
                    {
                        sbLine.Append((char)nByte);
                        continue;
                    }
                    string strCmd = sbLine.ToString().Trim();
                    sbLine.Clear();
                    string strReply;
                    lock (this)
                        strReply = Answer(strCmd);
                    Console.WriteLine("> " + strCmd + "\n< " + (strReply.Length > 70 ? strReply.Substring(0, 70) + "..." : strReply));
                    byte[] abReply = Encoding.ASCII.GetBytes(strReply + "\r\n");
                    fsOut.Write(abReply, 0, abReply.Length);
                    fsOut.Flush();
                }
            }
        }

        private void RestoreDefaults()
        {
            m_dictSetup.Clear();
            string[] astrSetup = m_strDevice == "RM2"
                ? new[] { "ALARM_THR_L", "10", "ALARM_THR_H", "40", "ALARM_MODE", "BOTH", "LOG_RATE", "30", "SENSOR_INTEGRATION_TIME", "NORMAL" }
                : new[] { "AVG_TIME", "30", "RESULT_UNIT", "V/m", "ALARM", "ALARM_NORMAL", "ALARM_THR_NORMAL", "40", "ALARM_THR_SHAPED", "20",
                          "AUTO_LIGHT", "10", "AUTO_POWER_OFF", "15", "AUTO_ZERO", "OFF", "SPATIAL_AVG_MODE", "SPHERICAL" };
            for (int i = 0; i < astrSetup.Length; i += 2)
                m_dictSetup[astrSetup[i]] = astrSetup[i + 1];
        }

        /// <summary>
        /// Data file lines: "dataset dd.MM.yy HH:mm:ss fineType avgTime interval standard name", then
        /// "voice ms Hz" (a tone as voice comment) and one line per record: E overload, E min, avg, max,
        /// H overload, H min, avg, max (raw values, 512 = 5 V/m or A/m). '#' starts a comment line.
        /// </summary>
        private void Load(string strDataFile)
        {
            foreach (string strLine in File.ReadAllLines(strDataFile))
            {
                string[] astr = strLine.Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
                if (astr.Length == 0 || astr[0].StartsWith("#"))
                    continue;
                if (astr[0] == "dataset")
                    m_lstDatasets.Add(new CStoredDataset
                    {
                        StoringDateTime = DateTime.ParseExact(astr[1] + " " + astr[2], "dd.MM.yy HH:mm:ss", m_Inv),
                        FineType = astr[3],
                        AvgTime = int.Parse(astr[4]),
                        Interval = int.Parse(astr[5]),
                        StandardName = string.Join(" ", astr.Skip(6)),
                    });
                else if (astr[0] == "voice")
                    m_lstDatasets.Last().Voice = Enumerable.Range(0, int.Parse(astr[1]) * 8)
                        .Select(i => (byte)(sbyte)(100 * Math.Sin(2 * Math.PI * int.Parse(astr[2]) * i / 8000))).ToArray();
                else
                    m_lstDatasets.Last().Records.Add(astr);
            }
        }

        /// <summary>The field at the probe now, in V/m: two slow waves plus the offset that zeroing removes.</summary>
        private double FieldStrength()
        {
            double rdT = (DateTime.Now - m_dtStart).TotalSeconds;
            return 2.5 + 1.2 * Math.Sin(2 * Math.PI * rdT / 30) + 0.4 * Math.Sin(2 * Math.PI * rdT / 7) + m_rdZeroOffset;
        }

        private string Answer(string strCmd)
        {
            int nSpace = strCmd.IndexOf(' ');
            string strKey = nSpace < 0 ? strCmd : strCmd.Substring(0, nSpace);
            string strArg = nSpace < 0 ? "" : strCmd.Substring(nSpace + 1).Trim();
            string[] astrIdentity = m_dictIdentity[m_strDevice];
            if (strKey == "REMOTE" && (strArg == "LC" || strArg == "LD"))
            {
                m_fRemote = strArg == "LD";
                return "0";
            }
            if (strKey == "SCREEN?")
                return Screenshot();
            if (!m_fRemote)
                return "412";
            switch (strKey)
            {
                case "DEVICE_INFO?":
                    return astrIdentity[0];
                case "PROBE_INFO?":
                    return astrIdentity[1];
                case "PROBE_DS?":
                    string[] astrProbe = astrIdentity[1].Split(',');
                    return "90,4," + astrProbe[0] + ",\"" + m_strDevice + " probe\"," + astrProbe[1] + "," + astrProbe[2] + ",\"DATE(" + astrProbe[2] + ", 08:00:00)\","
                        + astrProbe[9] + "," + astrProbe[10] + "," + ProbePart(astrIdentity[2], astrProbe, 5) + "," + ProbePart(astrIdentity[3], astrProbe, astrProbe[7] == "0" ? 5 : 7);
                case "MEAS?":
                    double rdE = FieldStrength();
                    string strZero = m_fZeroFinished ? "NBM_ZERO_FINISHED" : "NBM_ZERO_NO";
                    m_fZeroFinished = false;
                    return string.Format(m_Inv, "{0:0.0000},{1:0.000000},0.0,NO,{2},{3}", rdE, rdE / 377, strZero,
                        Math.Max(10, 100 - (int)(DateTime.Now - m_dtStart).TotalMinutes / 2));
                case "ZERO":
                    m_rdZeroOffset = 0;
                    m_fZeroFinished = true;
                    return "0";
                case "RESTORE_DEFAULTS":
                    RestoreDefaults();
                    return "0";
            }
            if (m_strDevice == "RM2" && strKey.StartsWith("DL_"))
                return AnswerDatalogger(strKey, strArg);
            string strName = strKey.TrimEnd('?');
            if (!m_dictSetup.ContainsKey(strName) || (strKey == strName && strArg.Length == 0))
                return "400";
            if (strKey != strName)
                return m_dictSetup[strName];
            // The unit is set by its enum name (VpM, V_m, ApM, mWpcm2, W_m2, ...) and read as its symbol.
            m_dictSetup[strName] = strName != "RESULT_UNIT" ? strArg
                : strArg.StartsWith("V") ? "V/m" : strArg.StartsWith("A") ? "A/m" : strArg.StartsWith("mW") ? "mW/cm^2" : "W/m^2";
            return "0";
        }

        private string AnswerDatalogger(string strKey, string strArg)
        {
            switch (strKey)
            {
                case "DL_FREE_MEM?":
                    return (100.0 * (m_nMemoryRecords - m_lstDatasets.Sum(d => d.Records.Count)) / m_nMemoryRecords).ToString("0.0", m_Inv);
                case "DL_NUMBER?":
                    return m_lstDatasets.Count.ToString();
                case "DL_DEL_ALL":
                    m_lstDatasets.Clear();
                    return "0";
            }
            int nIndex;
            if (!int.TryParse(strArg, out nIndex) || nIndex < 1 || nIndex > m_lstDatasets.Count)
                return "402";
            CStoredDataset ds = m_lstDatasets[nIndex - 1];
            string strHead = ds.Records.Count + "," + ds.StoringDateTime.ToString("dd.MM.yy,HH:mm:ss", m_Inv) + ",HST_RM2,";
            switch (strKey)
            {
                case "DL_INFO?":
                    return strHead + (ds.Voice != null ? "COMMENT" : "NO_COMMENT");
                case "DL_INFO_EXT?":
                    return ds.Interval + ",1," + ds.Interval;
                case "DL_DATA?":
                    long nStart = (long)(ds.StoringDateTime - new DateTime(1970, 1, 1)).TotalSeconds;
                    return strHead + ds.FineType + ",\"" + ds.StandardName + "\"," + ds.AvgTime
                        + string.Concat(ds.Records.Select((r, i) => "," + (nStart + i * ds.Interval) + "," + string.Join(",", r)));
                case "DL_VOICE?":
                    byte[] abVoice = ds.Voice ?? new byte[0];
                    return abVoice.Length + "," + Hex(abVoice);
            }
            return "400";
        }

        /// <summary>One calibration part of the probe data: the frequency limits of the probe info at nLimits, a fixed linearisation.</summary>
        private static string ProbePart(string strFieldType, string[] astrProbe, int nLimits)
        {
            string strFmin = astrProbe[nLimits], strFmax = astrProbe[nLimits + 1];
            return strFieldType + "," + strFmin + "," + strFmax + ",200,0.2,4.98E-06,-1.38E-05,-0.0123,0.0609,1.128,1.0,1.5,3,"
                + strFmin + ",1.0,1E9,1.05," + strFmax + ",1.1";
        }

        private static string Hex(byte[] abData)
        {
            StringBuilder sbHex = new StringBuilder();
            for (int i = 0; i < abData.Length; i++)
                sbHex.Append(i > 0 && i % 64 == 0 ? "\r" : "").Append(abData[i].ToString("X2"));
            return sbHex.ToString();
        }

        /// <summary>The display as a 1-bpp BMP file: 128x64 on the NBM-520, 320x256 on the others.</summary>
        private string Screenshot()
        {
            int nWidth = m_strDevice == "NBM-520" ? 128 : 320;
            int nHeight = nWidth == 320 ? 256 : 64;
            int nStride = nWidth / 8;
            byte[] abBmp = new byte[62 + nStride * nHeight];
            using (Bitmap bmp = new Bitmap(nWidth, nHeight))
            using (Graphics g = Graphics.FromImage(bmp))
            using (Font font = new Font(FontFamily.GenericSansSerif, nHeight / 8f, GraphicsUnit.Pixel))
            using (Font fontValue = new Font(FontFamily.GenericSansSerif, Math.Min(nHeight / 5f, nWidth / 11f), FontStyle.Bold, GraphicsUnit.Pixel))
            using (BinaryWriter w = new BinaryWriter(new MemoryStream(abBmp)))
            {
                g.Clear(Color.White);
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit;
                g.DrawRectangle(Pens.Black, 0, 0, nWidth - 1, nHeight - 1);
                g.DrawString(m_strDevice + (m_fRemote ? "  REMOTE" : ""), font, Brushes.Black, 2, 2);
                // The field in the unit of the setup: A/m = (V/m)/377, W/m^2 = (V/m)^2/377, 1 mW/cm^2 = 10 W/m^2.
                string strUnit;
                double rdE = FieldStrength();
                if (!m_dictSetup.TryGetValue("RESULT_UNIT", out strUnit))
                    strUnit = "V/m";
                double rdValue = strUnit == "V/m" ? rdE : strUnit == "A/m" ? rdE / 377 : rdE * rdE / 377 / (strUnit == "W/m^2" ? 1 : 10);
                g.DrawString(rdValue.ToString(rdValue < 0.1 ? "0.0000" : "0.00", m_Inv) + " " + strUnit, fontValue, Brushes.Black, 2, nHeight / 3);
                g.DrawString(DateTime.Now.ToString("HH:mm:ss", m_Inv), font, Brushes.Black, 2, nHeight * 3 / 4);
                w.Write(new[] { (byte)'B', (byte)'M' });
                foreach (int n in new[] { abBmp.Length, 0, 62, 40, nWidth, nHeight, 0x10001, 0, nStride * nHeight, 2835, 2835, 2, 0, 0, 0xFFFFFF })
                    w.Write(n);
                for (int y = 0; y < nHeight; y++)
                    for (int x = 0; x < nWidth; x++)
                        if (bmp.GetPixel(x, y).GetBrightness() > 0.5f)
                            abBmp[62 + (nHeight - 1 - y) * nStride + x / 8] |= (byte)(0x80 >> (x % 8));
            }
            return Hex(abBmp);
        }
        #endregion
    }
}
