using System;
using System.Diagnostics;
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CTimeResp : CResponse
	{
		public CTimeResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{}
		private DateTime	m_Time;
		public DateTime 	TimeParam01
		{
			get
			{
				// der erste Aufruf soll ausgeführt werden
				if(!m_fParsed )
				{
					try
					{
						string strTime	= m_strResp.Trim();
						// Only the time of day matters. The date part comes from
						// DateTime.ParseExact defaults. A failure yields 1.1.2000 01:00 and is
						// reported to the error handler.
						m_Time	= System.DateTime.ParseExact(
							strTime,
							@"HH:mm:ss",
							DateTimeFormatInfo.InvariantInfo);
					}
					catch
					{
						Trace.WriteLine("0086");
						Trace.Flush();
						m_Time	= new DateTime(2000,1,1,1,0,0);
						ParseErrorHandler();
					}
					m_fParsed = true;
				}
				return m_Time;
			}
		}
	}
}
