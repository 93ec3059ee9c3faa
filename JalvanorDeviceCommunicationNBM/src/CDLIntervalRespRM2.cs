/*
 * Parses an interval reply of three integers (interval, sample rate and last segment) and derives
 * a dataset duration from them. Each property parses lazily on its first read, and GetDuration
 * reads the properties, so it triggers the parse as well.
 */
using System;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CDLIntervalRespRM2 : CResponse
    {
        private int m_Interval;
        private int m_SampleRate;
        private int m_LastSegment;
        public CDLIntervalRespRM2(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }

        private void Parse()
        {
            if (m_fParsed)
                return;

            char[] sep = new char[] { ',' };

            // A short or malformed reply is reported and does not count as parsed.
            try
            {
                string[] strarr = m_strResp.Split(sep);

                if (strarr.Length < 3)
                {
                    ParseErrorHandler();
                    return;
                }
                // Fields after the third are ignored.
                m_Interval = Int32.Parse(strarr[0]);
                m_SampleRate = Int32.Parse(strarr[1]);
                m_LastSegment = Int32.Parse(strarr[2]);
            }
            catch 
            {
                ParseErrorHandler();
                return;
            }
            m_fParsed = true;
        }

        public Boolean IsDatasetCorrupt
        {
            // Only a reply that is the code 408 alone marks corruption; a LastSegment of 1408 does not.
            get { return ((m_strResp.Trim()) == "408"); }
        }

        #region properties
        public Boolean SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        public int Interval
        {
            get
            {
                Parse();
                return m_Interval;
            }
        }

        public int SampleRate
        {
            get
            {
                Parse();
                return m_SampleRate;
            }
        }

        public int LastSegment
        {
            get
            {
                Parse();
                return m_LastSegment;
            }
        }

        /// <summary>
        /// All segments but the last count as Interval each, and the last adds LastSegment divided
        /// by SampleRate. With Interval 60, LastSegment 150, SampleRate 10 and Count 3 the result
        /// is 60 * 2 + 15 = 135. A Count below 1 gives 0. A SampleRate of 0 makes the double
        /// division yield infinity or NaN instead of throwing.
        /// </summary>
        public double GetDuration(int Count)
        {
            if (Count < 1)
                return 0;
            
            double LastDur = (double)LastSegment / (double)SampleRate;
            return (double)Interval * (Count - 1) + LastDur;
        }

        #endregion
    }
}
