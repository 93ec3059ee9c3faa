/*
 * Requests info for one entry with "DL_INFO? <index>". Setting Index to 3 sends "DL_INFO? 3", and
 * an unset index sends 0. The normal reply is parsed by CDLInfoResp, with a ReadTimeout of 20000.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetDLInfoCmdRM2 : CCommand
    {
        private int m_nIndex;

        public CGetDLInfoCmdRM2()
        {
            ReadTimeout = 20000;
        }
	    
	    public override string TxString
        {
            get { return "DL_INFO? " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public int Index
        {
            set { m_nIndex = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CDLInfoResp(ResponseHandler, this);
        }

    }
}
