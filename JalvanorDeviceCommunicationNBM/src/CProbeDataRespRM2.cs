/*
 * Decodes a probe data record: identification and calibration header fields followed by two
 * calibration blocks, one per probe part. Parse first rewrites commas inside double-quoted strings
 * with CResponseHelper.ModifyStringsInResponse, so a plain split on ',' keeps quoted text in one
 * field. Parse_RM2 then walks the fields with a running index that ParseProbePart advances. Every
 * public property triggers the parse on first use. m_fParsed is set only after Parse_RM2
 * completes, so a failing reply is parsed and reported again on each read. CResponseHelper also
 * serves the other response classes that carry quoted strings.
 */
#region Using directives
using System;
using System.Text;
using Jalvanor.Setup.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.Constants.NBM;
using Jalvanor.Standard.NBM;
using System.Globalization;
#endregion

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CProbeDataRespRM2 : CResponse
	{
		#region Constructor
		public CProbeDataRespRM2( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{
		}
		#endregion
        
        #region Private methods

        private void Parse()
		{
			if( m_fParsed )
				return;

			// Parse_RM2 catches its own conversion errors, so this catch mainly covers the string
			// rewrite, for example a null reply.
			try
			{
				// alle Strings werden modifiziert, d.h. alle ','-Zeichen in Strings redizeirt
				// unmodifiziert würden einige Werte inkorrekt geparst
				string s1	= CResponseHelper.ModifyStringsInResponse( m_strResp );
                // Parse_RM2 reports its own errors and sets m_fParsed itself, only on success.
                Parse_RM2(s1); 
			}
			catch
			{
				// die Antwort des LF konnte nicht geparst werden
				this.ParseErrorHandler();
				return;
			}
		}

        /// <summary>
        /// Reads one probe part starting at index j and leaves j just past it, so two calls read
        /// part A and then part B from consecutive fields. The layout is the field type, eleven
        /// floats in fixed order, a count n, then n frequency/factor pairs. For example, n = 3
        /// consumes 1 + 11 + 1 + 6 = 19 fields.
        /// </summary>
        private void ParseProbePart(ref CProbePart ProbePart, string[] astrSeparated, ref int j)
        {
            ProbePart.FieldType = (teNBM)Enum.Parse(typeof(teNBM), astrSeparated[j++]);
            ProbePart.Fmin = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                   // header.FreqMin	  = float( 1e6 )
            ProbePart.Fmax = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                   // header.FreqMax	  = float( 20e9 )
            // Emax comes before Emin in the reply, and the reads follow that order.
            ProbePart.Emax = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                   // header.LevelMax  = float( 200.0*200.0 )
            ProbePart.Emin = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                   // header.LevelMin  = 0.0
            ProbePart.P1 = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                     // header.K1			= float( 4.9801843E-006 )
            ProbePart.P2 = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                     // header.K2			= float( -0.000013820892 )
            ProbePart.P3 = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                     // header.K3			= float( -0.0123296 )
            ProbePart.P4 = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                     // header.K4			= float( 0.06089676 )
            ProbePart.P5 = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                     // header.K5			= float( 1.128289 )
            ProbePart.k0 = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                     // header.k0	      = float( 1.0 )  
            ProbePart.kAvg = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);                   // header.kAverage	  = float( 1.5 )
            // A negative count makes the array allocation throw. A count larger than the remaining
            // fields runs past the end of the array. Both cases end in Parse_RM2's catch.
            int nNumOfAnisoCalibrationPoints = int.Parse(astrSeparated[j++]);                           // Anisotropie
            // Fresh arrays are allocated, so each part ends with exactly as many frequency/factor
            // entries as the count states.
            ProbePart.CalibrationFreqs = new double[nNumOfAnisoCalibrationPoints];
            ProbePart.CorrectionFactors = new float[nNumOfAnisoCalibrationPoints];
            for (int i = 0; i < nNumOfAnisoCalibrationPoints; i++)
            {
                ProbePart.CalibrationFreqs[i] = double.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);   //header.AnisoCurve.Frequency[i]
                ProbePart.CorrectionFactors[i] = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);   //header.AnisoCurve.Factor[i]
            }
        }
        /// <summary>
        /// Fills a probe part with fixed values instead of reading them from the reply. Frequency
        /// range is 1 to 1e9, level range 1 to 2, and all coefficients are 1.
        /// </summary>
        private void InitProbePartRM2(ref CProbePart ProbePart)
        {
            ProbePart.FieldType = teNBM.E;

            ProbePart.Fmin = 1e+0f;
            ProbePart.Fmax = 1e+9f;
            ProbePart.Emax = 2;
            ProbePart.Emin = 1;

            ProbePart.P1 = 1.0f;
            ProbePart.P2 = 1.0f;
            ProbePart.P3 = 1.0f;
            ProbePart.P4 = 1.0f;
            ProbePart.P5 = 1.0f;

            ProbePart.k0 = 1.0f;
            ProbePart.kAvg = 1.0f;

            // Three anisotropy points, each at frequency 1e9 with factor 1.0.
            int nNumOfAnisoCalibrationPoints = 3;
            ProbePart.CalibrationFreqs = new double[nNumOfAnisoCalibrationPoints];
            ProbePart.CorrectionFactors = new float[nNumOfAnisoCalibrationPoints];
            for (int i = 0; i < nNumOfAnisoCalibrationPoints; i++)
            {
                ProbePart.CalibrationFreqs[i] = 1e+9;   //header.AnisoCurve.Frequency[i]
                ProbePart.CorrectionFactors[i] = 1.0f;   //header.AnisoCurve.Factor[i]
            }
        }

        /// <summary>
        /// Walks the split fields with index j: nine header fields, then two probe parts, either
        /// parsed or filled with fixed values when the validity field is 0. Any conversion error
        /// lands in the local catch and is reported. Only a complete pass sets m_fParsed.
        /// </summary>
        private void Parse_RM2(string s1)
        {
            string[] astrSeparated;
            int j = 0;

            ////////////////
            // RM2 probe ///
            ////////////////
            try
            {
                astrSeparated = s1.Split(new char[] { ',' });
                // Nine fields cover the header read below. The probe parts need more, and a
                // shortfall there surfaces as an index exception caught below.
                if (astrSeparated.Length < 9)
                {
                    ParseErrorHandler();
                    return;
                }
                
                    j = 0;
                    // Only 0 selects the fixed probe parts. Any other value, not just 90, parses
                    // two parts from the reply.
                    m_nValidProbe = int.Parse(astrSeparated[j++]);                              //header.wDataValid	= WORD( 90 )		
                    // The field layout read below is the same whatever value this holds.
                    m_nVersionDataFormat = int.Parse(astrSeparated[j++]);                       //headerVersion.wVersion = 4
                    // GetUnmodifiedString turns the #' markers back into commas and trims the
                    // result.
                    m_strProdID = CResponseHelper.GetUnmodifiedString(astrSeparated[j++]);       //header.ProdID	= 'B-133'
                    m_strProbeName = CResponseHelper.GetUnmodifiedString(astrSeparated[j++]);    //header.Ident		= 'AD5 8953'
                    m_strSerialNo = CResponseHelper.GetUnmodifiedString(astrSeparated[j++]);     //header.SerialNum	= '19XY86'
                    // The date field is in dd.MM.yy form, parsed with the invariant format
                    // provider.
                    m_CalDate = DateTime.ParseExact(astrSeparated[j++].Trim(),
                        "dd.MM.yy",
                        NumberFormatInfo.InvariantInfo);                                       //header.CalDate	= '04.07.13'
                    // This field is skipped without being read, but it must be present so the
                    // later indices line up.
                    j++;                                                                        //header.LastData	= DATE( '04.07.13', '07:48:22',  [00:00:00], [+0100], 0 )
                    m_eShapedProbe = (teNBM)Enum.Parse(typeof(teNBM), astrSeparated[j++]);       //header.IsotropicType	= 'NO'
                    m_strStndName = CResponseHelper.GetUnmodifiedString(
                        astrSeparated[j++]);                                 						//header.IsotropicName	= 'Kein Labor'
                    // The ordering number and the reference field strength are set here rather
                    // than read from the reply. Math.Sqrt(10240) is about 101.19.
                    m_strOrderingNo = "OrderingNo";                                             //header.ProdCode	= 'HF74008-90.0'
                    m_rRefEFieldStrength = (float)Math.Sqrt(10240);                             //header.RefFieldStrength	= 

                    m_eConnectionType = teNBM.USB;                                              // the connection is not transmitted in RM2-probe
                    // The standard ID is not in this record and is set to 0.
                    m_nStndID = 0;
                    
                    // When the fixed values are used, j stays at 9 and any further fields are
                    // ignored.
                    if (m_nValidProbe == 0)
                    {
                        InitProbePartRM2(ref m_ProbePartA);
                        InitProbePartRM2(ref m_ProbePartB);
                    }
                    else
                    {
                        // Order matters: part B's fields follow part A's, and j carries the
                        // position from one call into the next.
                        ParseProbePart(ref m_ProbePartA, astrSeparated, ref j);
                        ParseProbePart(ref m_ProbePartB, astrSeparated, ref j);
                    }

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
        public bool SuccessfullyParsed
		{
			get
			{
				Parse();
				return m_fParsed;
			}
		}
		/// <summary>
		/// True only for exactly 90. A record with another nonzero value still has parsed probe
		/// parts but counts as invalid here.
		/// </summary>
		public bool ValidProbe
		{
			get
			{
				Parse();
				// m_nValidProbe - 0 if not valid, else 90
				return (m_nValidProbe == 90);
			}
		}
		public string ProbeName
		{
			get
			{
				Parse();
				return m_strProbeName;
			}
		}
		public string OrderingNumber
		{
			get
			{
				Parse();
				return m_strOrderingNo;
			}
		}
		public string SerialNumber
		{
			get
			{
				Parse();
				return m_strSerialNo;
			}
		}
		public DateTime CalibrationDate
		{
			get
			{
				Parse();
				return m_CalDate;
			}
		}
		public float RefEFieldStrength
		{
			get
			{
				Parse();
				return m_rRefEFieldStrength;
			}
		}
		public teNBM ConnectionType
		{
			get
			{
				Parse();
				return m_eConnectionType;
			}
		}
		public teNBM ShapedProbe
		{
			get
			{
				Parse();
				return m_eShapedProbe;
			}
		}
		/// <summary>
		/// Goes through ShapedProbe, which runs Parse.
		/// </summary>
		public bool IsShapedProbe
		{
			get
			{
				return ( this.ShapedProbe == teNBM.YES );
			}
		}
		public int StandardID
		{
			get
			{
				Parse();
				return m_nStndID;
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

		/// <summary>
		/// Returns the stored object itself, so a caller's changes show up in later reads. After a
		/// failed parse it may be only partly filled.
		/// </summary>
		public CProbePart ProbePartA
		{
			get
			{
				Parse();
				return m_ProbePartA;
			}
		}
		public CProbePart ProbePartB
		{
			get
			{
				Parse();
				return m_ProbePartB;
			}
		}

        /// <summary>
        /// Holds one probe part's calibration data and is filled field by field by ParseProbePart
        /// or InitProbePartRM2. CalibrationFreqs and CorrectionFactors always get the same length,
        /// and index i of one pairs with index i of the other.
        /// </summary>
        public class CProbePart
        {
            public teNBM FieldType;		        // header.Axis  = 'X'
            public float Fmin;                  // header.FreqMin	  = float( 1e6 )
            public float Fmax;                  // header.FreqMax	  = float( 20e9 )
            public float Emax;                  // header.LevelMax  = float( 200.0*200.0 )
            public float Emin;                  // header.LevelMin  = 0.0
            public float P1;                    // header.K1			= float( 4.9801843E-006 )
            public float P2;                    // header.K2			= float( -0.000013820892 )
            public float P3;                    // header.K3			= float( -0.0123296 )
            public float P4;                    // header.K4			= float( 0.06089676 )
            public float P5;                    // header.K5			= float( 1.128289 )
            public float k0;                    // header.k0	      = float( 1.0 )  
            public float kAvg;                  // header.kAverage	  = float( 1.5 )
            public double[] CalibrationFreqs;   //header.AnisoCurve.Frequency[i]
            public float[] CorrectionFactors;   //header.AnisoCurve.Factor[i]
        }
		#endregion

		#region Private member
        /// <summary>
        /// Raw validity field from the reply; ValidProbe compares it with 90.
        /// </summary>
        private int	m_nValidProbe;

        private int m_nVersionDataFormat;

        private string m_strProbeName;
        private string m_strProdID;
        private string m_strOrderingNo;
        private string m_strSerialNo;
        private DateTime m_CalDate;
        private float m_rRefEFieldStrength;
        private teNBM m_eConnectionType;

        private teNBM m_eShapedProbe;
        private int m_nStndID;
        private string m_strStndName;
        
        /// <summary>
        /// Both parts are created up front and filled in place, so ProbePartA and ProbePartB never
        /// return null.
        /// </summary>
        private CProbePart m_ProbePartA = new CProbePart();
        private CProbePart m_ProbePartB = new CProbePart();                     
		#endregion
	}
    /// <summary>
    /// some frequently needed utilities to parse the responses
    /// </summary>
    internal static class CResponseHelper
    {
        /// <summary>
        /// all ',' characters within a double-quoted string are replaced by #' and the quotes are removed
        /// </summary>
        /// <param name="Response"></param>
        /// <returns></returns>
        public static string ModifyStringsInResponse(string Response)
        {
            // The flag toggles at each double quote, so quotes must come in pairs; an unmatched
            // quote turns every later comma into the marker. For example, 1,"a,b",2 becomes
            // 1,a#'b,2, which splits into three fields.
            bool fInString = false;
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < Response.Length; i++)
            {
                // Quote characters themselves are dropped from the output.
                if (Response[i] == '"')
                {
                    if (fInString)
                        fInString = false;
                    else
                        fInString = true;
                }
                else
                {
                    if (Response[i] == ',')
                    {
                        if (fInString)
                            sb.Append("#'");
                        else
                            sb.Append(',');
                    }
                    else
                    {
                        sb.Append(Response[i]);
                    }
                }

            }
            return sb.ToString();
        }
        /// <summary>
        /// Reverses the marker, so a#'b becomes a,b. A literal #' already present in the reply also
        /// becomes a comma.
        /// </summary>
        public static string GetUnmodifiedString(string s)
        {
            return s.Replace("#'", ",").Trim();
        }
    }
}
