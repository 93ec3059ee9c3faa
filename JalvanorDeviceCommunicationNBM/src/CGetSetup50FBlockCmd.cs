using System;

namespace Jalvanor.DeviceCommunication.NBM
{
	/// <summary>
	/// Class for readout of a setup-50F-Block from the device.
	/// </summary>
	public class CGetSetup50FBlockCmd : CCommand
	{
        /// <summary>
        /// Constructor. Initializes read timeout.
        /// </summary>
		public CGetSetup50FBlockCmd()
		{
			// A setup block reply is long, so this read gets an 8 s timeout instead of the
			// default.
			ReadTimeout = 8000;
		}

        public override string TxString
		{
			get {return "PARSET? " + m_nIndex.ToString();}
		}

		public override teCmdRespGroup CmdRespGroup
		{
			// LONG_RESP, because the whole setup block comes back in one reply.
			get {return teCmdRespGroup.LONG_RESP;}
		}

		private int m_nIndex;

		/// <summary>
		/// Picks which stored setup is read; sent as "PARSET? n".
		/// </summary>
		public int Index
		{
			set {m_nIndex = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CSetupBlockResp(ResponseHandler, this);
		}

	}
}
