/*
 * Maps a reply to an integer on first read: text states become sentinel values, and anything else
 * is parsed as a number.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CEnumIntResp : CResponse
	{
		public CEnumIntResp(	ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd )
		{}

		private int m_nParam01 = 0;
		public int Param01
		{
			get
			{
				if(!m_fParsed)
				{
					try
					{
						// These are substring tests. A reply containing "OFF" maps to -1 and one
						// containing "PERMANENT" to Int32.MaxValue; otherwise the whole reply must
						// parse as an integer.
						if(m_strResp.Contains("OFF"))
							m_nParam01 = -1;
						else if(m_strResp.Contains("PERMANENT"))
							m_nParam01 = Int32.MaxValue;
						else
							m_nParam01 = Int32.Parse(m_strResp);
						// Set only on success. After a failure the value is -1, and every later
						// read retries and reports again.
						m_fParsed = true;
					}
					catch
					{
						m_nParam01 = -1;
						this.ParseErrorHandler();
					}
				}
				return m_nParam01;
			}
		}
	}
}
