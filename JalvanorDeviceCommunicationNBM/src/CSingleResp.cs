/*
 * Reads the whole reply as a float with invariant formatting when rParam01 is first read.
 */
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSingleResp : CResponse 
	{
		public CSingleResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{}

		private float	m_rVal = 0;
		public float	rParam01
		{
			get
			{
				if(!m_fParsed)
				{
					try
					{
						m_rVal	= float.Parse(m_strResp, NumberFormatInfo.InvariantInfo );
					}
					catch{ this.ParseErrorHandler(); }
					// Set even on failure, so a bad reply yields 0 and is parsed only once.
					m_fParsed = true;
				}
				return m_rVal;
			}
		}
	}
}
