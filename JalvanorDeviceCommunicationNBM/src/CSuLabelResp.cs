/*
 * Takes the whole reply as a label, parsed on first read and cached. Running
 * ModifyStringsInResponse and then GetUnmodifiedString amounts to removing quote characters and
 * trimming, so a quoted "A,B" yields A,B.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSuLabelResp : CResponse
	{
		public CSuLabelResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{
		}
		
		#region Private Methods
		private void Parse()
		{
			if(m_fParsed)
				return;
			
			try
			{
				string str = CResponseHelper.ModifyStringsInResponse( m_strResp );
				m_strSuLabel = CResponseHelper.GetUnmodifiedString( str );
			}
			catch
			{
				ParseErrorHandler();
				return;
			}
			m_fParsed = true;
		}
        #endregion

        #region public methods
        public string SuLabel
        {
            get
            {
                Parse();
                return m_strSuLabel;
            }
        }
		#endregion

		#region private member

		/// <summary>
		/// Stays empty until a parse succeeds.
		/// </summary>
		private string m_strSuLabel = "";
		#endregion
    }
}
