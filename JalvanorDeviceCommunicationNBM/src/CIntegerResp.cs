/*
 * Reads the first comma-separated field of a reply as an integer, parsing on the first property
 * read and caching the result.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CIntegerResp : CResponse
	{
		public CIntegerResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{}

		#region Private methods
		private void Parse()
		{
			if(!m_fParsed)
			{
				try
				{ 
					// Only the first field counts: " 42,7" gives 42 and the rest is ignored.
					string[] str = (m_strResp.Trim()).Split(',');
					m_nVal = Int32.Parse( str[0] );
					// Set only on success. While the reply is bad, each read parses again and
					// reports again, and nParam01 returns 0.
					m_fParsed = true;
				}
				catch{ this.ParseErrorHandler(); }
			}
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
		public int	nParam01
		{
			get
			{
				Parse();
				return m_nVal;
			}
		}
		#endregion

		#region Private Variables
		private int	m_nVal;
		#endregion
	}
}
