/*
 * Parses a reply as a single integer error code, lazily and cached. While the reply is not an
 * integer, ErrorCode keeps its initial value and every read retries the parse.
 */
using System;
using Jalvanor.DeviceCommunication;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CErrorCodeResp : CResponse
	{
		// default value - the device was unable to provide an error code
		private int	m_nErrorCode = 499;
		public CErrorCodeResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base( ResponseHandler, Cmd )
		{}
		#region Private methods
		private void Parse()
		{
			if( m_fParsed )
				return;
			
			try
			{
				// The entire reply must be one integer. Int32.Parse allows surrounding whitespace
				// but not further fields or a decimal point.
				m_nErrorCode = Int32.Parse( m_strResp );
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
		public int	ErrorCode
		{
			get
			{
				Parse();
				return m_nErrorCode;
			}
		}
		public bool SuccessfullyParsed
		{
			get
			{
				Parse();
				return m_fParsed;
			}
		}
		#endregion
	}
}
