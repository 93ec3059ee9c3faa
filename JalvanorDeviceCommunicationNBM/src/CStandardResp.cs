/*
 * Builds a CStandard from a reply holding a name followed by an E-field table and an H-field
 * table. Each table is a start frequency, a count, and that many triples of frequency, value and
 * steepness. The result goes to m_Stnd only after both tables parse, so a failed parse leaves
 * Standard null. Parsing is lazy and is retried on each read until it succeeds.
 */
using System;
using System.Globalization;
using Jalvanor.Setup.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.Constants.NBM;
using Jalvanor.Standard.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CStandardResp : CResponse
	{
		public CStandardResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler,Cmd)
		{
		}

		private void Parse()
		{
			if(m_fParsed)
				return;
			CStandard stnd = null;
			
			try
			{
				int i = 0;
				string s1	= CResponseHelper.ModifyStringsInResponse( m_strResp );
				string[] astrSeparated = s1.Split(new char[]{','});

				// The check needs at least 11 fields, the size of a reply with exactly one segment
				// per table. Longer tables that are cut short fail later through an index
				// exception.
				if(astrSeparated.Length < 11)
				{
					ParseErrorHandler();
					return;
				}
                
				stnd = new CStandard();
                // E-Field
                stnd.StandardName = CResponseHelper.GetUnmodifiedString(astrSeparated[i++]);

                stnd.EStartFrequency = Double.Parse(astrSeparated[i++], NumberFormatInfo.InvariantInfo);
                Int32 nCountE = Int32.Parse(astrSeparated[i++]);
                int upperBoundE;
                // i advances twice in the body and once in the loop header, so each pass consumes
                // one triple. For example, nCountE = 2 starting at i = 3 reads fields 3 to 8 and
                // leaves i at 9.
                for (upperBoundE = i + 3 * nCountE; i < upperBoundE; i++)
                {
                    CStandardSegment stndSeg = new CStandardSegment();
                    stndSeg.Frequency = Double.Parse(astrSeparated[i++], NumberFormatInfo.InvariantInfo);
                    stndSeg.Value = Single.Parse(astrSeparated[i++], NumberFormatInfo.InvariantInfo);
                    stndSeg.Steepness = Single.Parse(astrSeparated[i], NumberFormatInfo.InvariantInfo);
                    stnd.AddEFieldSegment(stndSeg);
                }
				
                // The H-field table begins right after the last E-field triple.
                stnd.HStartFrequency = Double.Parse(astrSeparated[i++], NumberFormatInfo.InvariantInfo);
                Int32 nCountH = Int32.Parse(astrSeparated[i++]);
                int upperBoundH;
                for (upperBoundH = i + 3 * nCountH; i < upperBoundH; i++)
                {
                    CStandardSegment stndSeg = new CStandardSegment();
                    stndSeg.Frequency = Double.Parse(astrSeparated[i++], NumberFormatInfo.InvariantInfo);
                    stndSeg.Value = Single.Parse(astrSeparated[i++], NumberFormatInfo.InvariantInfo);
                    stndSeg.Steepness = Single.Parse(astrSeparated[i], NumberFormatInfo.InvariantInfo);
                    stnd.AddHFieldSegment(stndSeg);
                }
				
            }
			catch
			{
                ParseErrorHandler();
                return;
			}
			
			// Assigned only here, after both tables have parsed.
			m_Stnd		= stnd;
			m_fParsed	= true;
		}
		#region public methods
		public bool SuccessfullyParsed
		{get{Parse();return m_fParsed;}}
		public CStandard Standard
		{get{Parse();return m_Stnd;}}
		#endregion

		private CStandard m_Stnd;
	}
}
