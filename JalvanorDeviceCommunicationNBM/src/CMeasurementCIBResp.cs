/*
 * Splits a measurement reply into three numeric results, a stop flag, a zero flag and a battery
 * value, in that field order. Parsing is lazy and cached; while it keeps failing, each property
 * read runs it again and reports again. ValuesString hands out the raw reply without parsing.
 */
using System;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CMeasurementCIBResp : CResponse
    {
        public CMeasurementCIBResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd)
		{
		}

		#region Private Methods
		private void Parse()
		{
			if( m_fParsed )
				return;
			
			try
			{
				string[] astrSeparated = m_strResp.Split(new char[]{','});
                // At least six fields are required, and any fields beyond the sixth are ignored.
                if (astrSeparated.Length < 6)
				{
					ParseErrorHandler();
					return;
				}
                // Invariant formatting means the decimal separator must be a period, as in "12.5".
                // Surrounding whitespace is accepted.
                m_dResult1 = double.Parse(astrSeparated[0], System.Globalization.NumberFormatInfo.InvariantInfo);
                m_dResult2 = double.Parse(astrSeparated[1], System.Globalization.NumberFormatInfo.InvariantInfo);
                m_dResult3 = double.Parse(astrSeparated[2], System.Globalization.NumberFormatInfo.InvariantInfo);
                // Both flags are trimmed and matched against teNBM member names.
                m_eStopFlag = (teNBM)Enum.Parse(typeof(teNBM), astrSeparated[3].Trim());
                m_eZeroFlag = (teNBM)Enum.Parse(typeof(teNBM), astrSeparated[4].Trim());
                // The battery field must be an integer. A fraction here fails the whole parse, but
                // the values already assigned above stay in their fields.
                m_nBatCap = Int32.Parse(astrSeparated[5]);
			}
			catch
			{
				ParseErrorHandler();
				return;
			}
			m_fParsed = true;
		}
		#endregion

		#region public methods
		public bool SuccessfullyParsed
		{
			get
			{
				Parse();
				return m_fParsed;
			}
		}
		public double Result1
		{
			get
			{
				Parse();
				return m_dResult1;
			}
		}
		public double Result2
		{
			get
			{
				Parse();
				return m_dResult2;
			}
		}
        public double Result3
        {
            get
            {
                Parse();
                return m_dResult3;
            }
        }
		public teNBM StopFlag
		{
			get
			{
				Parse();
				return m_eStopFlag;
			}
		}
		public teNBM ZeroFlag
		{
			get
			{
				Parse();
				return m_eZeroFlag;
			}
		}
		public int BatteryCap
		{
			get
			{
				Parse();
				return m_nBatCap;
			}
		}
        public string ValuesString
        {
            get
            {
                return m_strResp;
            }
        }
		#endregion
		
		#region Private member
        private double m_dResult1;
        private double m_dResult2;
        private double m_dResult3;
        private teNBM m_eStopFlag;
        private teNBM m_eZeroFlag;
        private int m_nBatCap;
        #endregion
    }
}
