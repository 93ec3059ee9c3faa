/*
 * Converts a reply holding a date in dd.MM.yy form into a DateTime on the first read of
 * DateParam01, then caches it.
 */
using System;
using System.Diagnostics;
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CDateResp : CResponse
	{
		public CDateResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{}
		
		
		private DateTime	m_Date;
		public DateTime 	DateParam01
		{
			get
			{
				// der erste Aufruf soll ausgeführt werden
				if(!m_fParsed)
				{
					// Translate datestring into DateTime format
					try
					{
						string strDate = m_strResp.Trim();
						// The two-digit year is resolved by the invariant calendar, so "05.03.24"
						// gives 5 March 2024.
						m_Date = System.DateTime.ParseExact(strDate, @"dd.MM.yy", DateTimeFormatInfo.InvariantInfo  );
					}
					catch
					{
						Trace.WriteLine("0087");
						Trace.Flush();
						// On failure the value becomes 1 January 2000, 01:00:00. The flag is still
						// set below, so the reply is not parsed again.
						m_Date	= new DateTime(2000,1,1,1,0,0);
					}
					m_fParsed = true;
				}
				return m_Date;
			}
		}
	}
}
