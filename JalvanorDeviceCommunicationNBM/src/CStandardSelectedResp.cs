/*
 * Turns a reply naming the selected standard into its index and name, parsed on first access of
 * either property. m_fParsed is set only on success, so a failed reply is parsed again on each
 * access.
 */
using System;
using Jalvanor.Setup.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
	/// <summary>
	/// Reply layout: index, then the quoted standard name. Fields beyond these are ignored.
	/// </summary>
	public class CStandardSelectedResp : CResponse
	{
		public CStandardSelectedResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{
		}

		private void Parse()
		{
			if(m_fParsed)
				return;
			
			try
			{
				// Masking keeps a quoted comma inside field 1, so 3,"A, B" yields index 3 and the
				// name A, B.
				string s1	= CResponseHelper.ModifyStringsInResponse( m_strResp );
				string[] astrSeparated = s1.Split(new char[]{','});

				if( astrSeparated.Length < 2)
				{
					ParseErrorHandler();
					return;
				}
				m_nIndex		= Int32.Parse(astrSeparated[0]);
				m_strStndName	= CResponseHelper.GetUnmodifiedString( astrSeparated[1] );
			}
			catch
			{
				ParseErrorHandler();
				return;
			}
			m_fParsed = true;
		}
		public int Index
		{
			get
			{
				Parse();
				return m_nIndex;
			}
		}
		public string StandardName
		{
			get
			{
				Parse();
				return m_strStndName;
			}
		}

		private int m_nIndex;
		/// <summary>
		/// Starts empty, so StandardName is never null after a failed parse.
		/// </summary>
		private string m_strStndName = "";
	}
}
