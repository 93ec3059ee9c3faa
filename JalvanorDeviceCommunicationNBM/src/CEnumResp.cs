/*
 * Turns the first comma-separated field of a reply into a teNBM value. Replies to
 * CGetResultUnitCmd use their own mapping of unit strings, and all other replies go through
 * Enum.Parse.
 */
using System;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CEnumResp : CResponse
	{
		public CEnumResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{}

		private teNBM	m_eVal	= 0;
		public teNBM	eParam01
		{
			get
			{
				if(!m_fParsed)
				{
					try
					{ 
						string str = m_strResp.Trim().Split(',')[0];
						// This is an exact type comparison, so a command derived from
						// CGetResultUnitCmd takes the Enum.Parse path instead.
						if(this.Command.GetType() == typeof(CGetResultUnitCmd))
						{
							// Sonderlocke, Get:Unit? liefert andere Werte zurück als Send:Unit
							if(str=="V/m")
								m_eVal = teNBM.V_m;
							else if(str=="A/m")
								m_eVal = teNBM.A_m;
							else if(str=="mW/cm^2")
								m_eVal = teNBM.mW_cm2;
							else if(str=="W/m^2")
								m_eVal = teNBM.W_m2;
						}
						else
						{
							// Enum.Parse matches member names case-sensitively here. It also
							// accepts numeric strings, which map to the member with that value.
							m_eVal	= (teNBM)Enum.Parse(typeof(teNBM), str);
						}
					}
					catch{ this.ParseErrorHandler(); }
					// Set whatever the outcome. A unit string that matches none of the four cases
					// keeps the value 0 without any error report.
					m_fParsed = true;
				}
				return m_eVal;
			}
		}
	}
}
