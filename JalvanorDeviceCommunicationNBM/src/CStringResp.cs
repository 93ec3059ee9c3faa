/*
 * Returns the trimmed reply as a string, and can also interpret it as a teNBM member name.
 */
using System;
using Jalvanor.DeviceCommunication;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CStringResp : CResponse
	{
		public CStringResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{}
		
		private string m_strTrimmedResp = "";
		public string StringParam01
		{
			get
			{
				if(!m_fParsed )
				{
					try
					{
						m_strTrimmedResp = m_strResp.Trim();
					}
					catch{ this.ParseErrorHandler(); }
					// Set even after a failure, which only a null reply causes; StringParam01 then
					// stays the empty string.
					m_fParsed = true;
				}
				return m_strTrimmedResp;
			}
		}
		public teNBM	eParam01
		{
			get
			{
				try
				{ 
					// Not cached: each read parses the string again. A name that matches no member
					// is reported and gives UNDEFINED.
					return (teNBM)System.Enum.Parse( typeof(teNBM), this.StringParam01 );
				}
				catch{ this.ParseErrorHandler();}
				return teNBM.UNDEFINED;
			}
		}
	}
}
