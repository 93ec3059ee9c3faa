/*
 * Requests extended info for one entry with "DL_INFO_EXT? <index>", where the index stays 0 until
 * Index is set. It uses a ReadTimeout of 20000 and parses the normal reply with
 * CDLIntervalRespRM2.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetDLInfoExtCmdRM2 : CCommand
    {
        private int m_nIndex;

        public CGetDLInfoExtCmdRM2()
        {
            ReadTimeout = 20000;
        }
	    
	    public override string TxString
        {
            get { return "DL_INFO_EXT? " + m_nIndex.ToString(); }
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
            return new CDLIntervalRespRM2(ResponseHandler, this);
        }

    }
}
