/*
 * Splits a device reply into three state/version pairs: the first firmware updater, the second
 * one, and the firmware itself, in that field order. Each version field loses its first character
 * and gains ".0" before it becomes a Version. Parsing happens on the first property read and is
 * cached through the inherited m_fParsed flag; while it keeps failing, each read runs it again and
 * reports again. WasCommandUnknown looks at the raw reply directly and never triggers parsing.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CCheckVersionsResp : CResponse
    {
        public CCheckVersionsResp(ResponseHandlerDelegate ResponseHandler, CCommand cmd)
            : base(ResponseHandler, cmd)
        { }

        private void Parse()
		{
			if( m_fParsed )
				return;
			
			try
			{
				string[] astrSeparated = m_strResp.Split(new char[]{','});
				// Six fields are needed, a state and a version for each of the three parts. Extra
				// fields are ignored.
				if(astrSeparated.Length < 6)
				{
                    ParseErrorHandler();
					return;
				}
				string str;
                // i walks the fields strictly in order, so the sequence of reads below must match
                // the reply layout.
                int i = 0;
                m_strFWUpdater1State = astrSeparated[i++].Trim();

                // For example, " x2.05" trims to "x2.05", loses its first character and becomes
                // "2.05.0".
                str = astrSeparated[i++].Trim().Remove(0, 1);
                str += ".0";
                m_FWUpdater1Version = new Version(str);

                m_strFWUpdater2State = astrSeparated[i++].Trim();

                str = astrSeparated[i++].Trim().Remove(0, 1);
                str += ".0";
                m_FWUpdater2Version = new Version(str);

                m_strFirmwareState = astrSeparated[i++].Trim();

                str = astrSeparated[i].Trim().Remove(0, 1); str += ".0";
                m_FWVersion = new Version(str);
			}
			catch
			{
                ParseErrorHandler();
                return;
			}

			m_fParsed = true;
		}

        #region public methods
        public bool IsFWUpdater1OK
        {
            get
            {
                Parse();
                // OK only on an exact, case-sensitive match. If parsing stopped before this field
                // was read, the state is null and this yields false.
                return m_strFWUpdater1State == "OK";
            }
        }
        public bool WasCommandUnknown
        {
            get
            {
                // Only checks whether the trimmed raw reply starts with '4'. Parse is not invoked,
                // so this works even on a reply that cannot be parsed.
                return m_strResp.Trim().StartsWith("4");
            }
        }
        public bool SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }
        public bool IsFWUpdater2OK
        {
            get
            {
                Parse();
                // Same exact "OK" comparison as for the first updater; null after an early parse
                // failure gives false.
                return m_strFWUpdater2State == "OK";
            }
        }
        public bool IsFirmwareOK
        {
            get
            {
                Parse();
                return m_strFirmwareState == "OK";
            }
        }
        public Version FWUpdater1Version
        {
            get
            {
                Parse();
                return m_FWUpdater1Version;
            }
        }

        public Version FWUpdater2Version
        {
            get
            {
                Parse();
                return m_FWUpdater2Version;
            }
        }
        public Version FirmwareVersionRead
        {
            get
            {
                Parse();
                return m_FWVersion;
            }
        }
        #endregion

        #region private member
        private string m_strFWUpdater1State;
        private string m_strFWUpdater2State;
        private string m_strFirmwareState;
        private Version m_FWUpdater1Version;
        private Version m_FWUpdater2Version;
        private Version m_FWVersion;
        #endregion
    }
}
