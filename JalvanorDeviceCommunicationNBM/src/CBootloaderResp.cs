/*
 * Interprets the reply to a bootloader query. The reply is a comma-separated line: its first field
 * says whether the bootloader is active, and its third field carries a version. Parse runs lazily
 * on the first property read and caches its outcome in the inherited m_fParsed flag. On failure
 * the flag stays false, so every later property read runs Parse again and calls ParseErrorHandler
 * again.
 */
using System;
using System.Diagnostics;
using Jalvanor.DeviceCommunication;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CBootloaderResp : CResponse
    {
        #region Konstruktor
		public CBootloaderResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{
		}
		#endregion
		#region Private methods
		private void Parse()
		{
			if( m_fParsed )
				return;
			
			try 
			{
				string str = m_strResp;

				string[] arstrResp = str.Split(',');

                // arstrResp[0] - "YES" or "NO"
                // arstrResp[1] - BB50/60/NBM
                // arstrResp[2] - FW version

                if (arstrResp.Length < 3)
				{
					// Fewer than three fields throws, and the catch block below traces the code
					// and reports the parse error.
					throw new Exception();
				}
				arstrResp[0] = arstrResp[0].Trim();
				// "BL1" and "BL2" count the same as "YES". Any first field other than these and
				// "NO" fails the parse.
				if( arstrResp[0] == "YES" || arstrResp[0] == "BL1" || arstrResp[0] == "BL2" )
					m_eBootloader = teNBM.YES;
				else if( arstrResp[0] == "NO" )
					m_eBootloader = teNBM.NO;
				else
					throw new Exception();

                // The device type is set to BB50 whatever the second field holds; that field is
                // never read.
                m_eDeviceType = teNBM.BB50;
                // Drops the first character of the version field and appends ".0", so a field
                // "x1.2" becomes "1.2.0". An empty field makes Remove throw, and a one-character
                // field leaves ".0", which Version rejects.
                str = arstrResp[2].Trim().Remove(0, 1);
                str += ".0";
                m_FWUpVersion = new Version(str);
			}
			catch
			{
                Trace.WriteLine("0133");
                Trace.Flush();
                ParseErrorHandler();
				return;
			}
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
		public teNBM Bootloader
		{
			get
			{
				Parse();
				return m_eBootloader;
			}
		}
		public teNBM DeviceType
		{
			get
			{
				Parse();
				return m_eDeviceType;
			}
		}
        public Version FirmwareUpdaterVersion
        {
            get
            {
                Parse();
                return m_FWUpVersion;
            }
        }
		#endregion

		#region Private member
		private	teNBM		m_eBootloader;
		private teNBM		m_eDeviceType;
        private Version     m_FWUpVersion;
        #endregion
	}
}
