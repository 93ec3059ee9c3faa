/*
 * Turns a device option reply into a lock state and a name. Every property calls Parse first,
 * which returns at once when m_fParsed is set, so the reply is read only once after a full parse
 * or a caught failure.
 */
#region Using directives

using System;

#endregion

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CDeviceOptionResp : CResponse
    {
        #region Constructor

        public CDeviceOptionResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{
		}
		
		#endregion

		#region private methods
		private void Parse()
		{
			if( m_fParsed )
				return;
			
			try 
			{
                // Reply layout: lock state name, then a quoted name.
                string[] arstrResp = CResponseHelper.ModifyStringsInResponse( m_strResp ).Split(',');

                // This return skips setting m_fParsed, so a reply with fewer than two fields is
                // parsed again, and reported again, on each later property access.
                if (arstrResp.Length < 2)
				{
					ParseErrorHandler();
					return;
				}
				// Enum.Parse also accepts a number string here, so a field of 1 gives LOCKED.
				m_eState = (teState)Enum.Parse (typeof(teState), arstrResp[0].Trim());
				m_strName = CResponseHelper.GetUnmodifiedString( arstrResp[1] );
			}

			catch
			{
				ParseErrorHandler();
			}
			
			// Set even after a failure, so the parse is not repeated and State keeps its default,
			// UNLOCKED.
			m_fParsed = true;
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
                
        public teState 	State 
		{
			get
			{
				Parse();
				return m_eState;
			}
		}

        public string Name
		{
			get
			{
				Parse();
				return m_strName;
			}
		}
		#endregion

		#region Private member
        public enum teState
        {
            UNLOCKED     = 0,
            LOCKED       = 1,
            UNKNOWN      = 2,
        };

        private teState m_eState;
        private string m_strName;

		#endregion
    }
}
