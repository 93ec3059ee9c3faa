/*
 * Requests one data set by sending "DL_DATA? <index>", where the index comes from the write-only
 * Index property and stays 0 until it is set. The reply belongs to the long response group and is
 * parsed by CDLDatasetRespRM2.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetDLDataCmdRM2 : CCommand
    {
        private int m_nIndex;

        public CGetDLDataCmdRM2()
        {
            ReadTimeout = 20000;
        }
    	
	    public override string TxString
        {
            get { return "DL_DATA? " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.LONG_RESP; }
        }

        public int Index
        {
            set { m_nIndex = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CDLDatasetRespRM2(ResponseHandler, this);
        }

    }
}
