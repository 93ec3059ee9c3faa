/*
 * Reads the whole reply as a double with invariant formatting on the first access to dParam01.
 */
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CDoubleResp : CResponse
	{
		public CDoubleResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{}

		private double	m_dVal = 0;
		public double	dParam01
		{
			get
			{
				if(!m_fParsed)
				{
					try
					{
						m_dVal	= double.Parse(m_strResp, NumberFormatInfo.InvariantInfo );
					}
					catch{ this.ParseErrorHandler(); }
					// Set even after a failure, so a bad reply yields 0 and is parsed only once.
					m_fParsed = true;
				}
				return m_dVal;
			}
		}
	}
}
