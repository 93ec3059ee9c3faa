/*
 * Exposes the trimmed reply as a firmware part number, computed on the first property read and
 * then cached.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetFWPartNumberResp : CResponse
    {
        public CGetFWPartNumberResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
		{}
        
        #region Private methods
		
		private void Parse()
		{
			if( m_fParsed )
				return;
			
			// Trimming is the only step, so any non-null reply succeeds. A null reply throws,
			// which leaves SuccessfullyParsed false and FWPartNumber null.
			try
			{
				//einfache Stringantwort z.B. 'BB60A'
                m_strFWPartNumber = m_strResp.Trim();
			}
			catch
			{
				ParseErrorHandler();
				return;
			}
			m_fParsed = true;
		}
		#endregion

		#region Public Methods
		public bool SuccessfullyParsed
		{
			get
			{
				Parse();
				return m_fParsed;
			}
		}
		public string FWPartNumber
		{
			get
			{
				Parse();
				return m_strFWPartNumber;
			}
		}
		#endregion

		#region private Variables

		//Parameters from the response
		private string	m_strFWPartNumber;
		
		#endregion
    }
}
