/*
 * Reads a setup block reply made of a revision, a count n, and n pairs of command and value. Each
 * pair goes into a CSetup550 through SetValue. Commas inside quoted strings are protected with
 * CResponseHelper before the split and restored for each field.
 */
using System;
using Jalvanor.Setup.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetupBlockResp : CResponse
	{
		public CSetupBlockResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{
		}

		private void Parse()
		{
			if(m_fParsed)
				return;
			
			try
			{
				int j = 0;
				string s1	= CResponseHelper.ModifyStringsInResponse( m_strResp );
				string[] astrSeparated = s1.Split(new char[]{','});
				// setup revision
				int.Parse(astrSeparated[j++]);
				// The revision field before this one is converted only to check that it is an
				// integer; its value is not kept. This field gives the pair count n.
				int n		= Int32.Parse(astrSeparated[j++]);
				
				// Two header fields plus two per pair, so n = 3 needs at least 8 fields. A
				// negative n lowers the bound below 2, and the loop then runs zero times.
				int length	= n*2 + 2;
				if(astrSeparated.Length < length)
				{
					ParseErrorHandler();
					return;
				}
				// Pairs already passed to SetValue stay in the setup if a later step throws, even
				// though SuccessfullyParsed then reports false.
				for(int i=0; i<n; i++)
				{
					string strSCPICommand = CResponseHelper.GetUnmodifiedString( astrSeparated[j++] );
					string strValue = CResponseHelper.GetUnmodifiedString( astrSeparated[j++] );
					m_CSetup550.SetValue(strSCPICommand, strValue);
				}
			}
			catch
			{
				ParseErrorHandler();
				return;
			}
			m_fParsed = true;
		}
		#region public methods
		public bool SuccessfullyParsed
		{get{Parse();return m_fParsed;}}
		
		public CSetup550 Setup550
		{get{Parse();return m_CSetup550;}}
		#endregion
		#region private Mitglied	
		/// <summary>
		/// Created with the instance, so Setup550 never returns null, even after a failed parse.
		/// </summary>
		CSetup550 m_CSetup550 = new CSetup550();
		#endregion
	}
}
