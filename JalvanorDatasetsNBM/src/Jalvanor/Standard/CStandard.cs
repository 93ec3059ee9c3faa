using System.Collections.Generic;

namespace Jalvanor.Standard.NBM
{
    /// <summary>
    /// A safety or user standard: its reference level curves for the E and the H field. Each
    /// curve starts at its start frequency and is a list of segments in rising frequency order.
    /// </summary>
    public class CStandard
    {
        #region Private Variables
        private string m_strStandardName = "";
        private double m_dEStartFrequency;
        private double m_dHStartFrequency;
        private List<CStandardSegment> m_lstEFieldSegments = new List<CStandardSegment>();
        private List<CStandardSegment> m_lstHFieldSegments = new List<CStandardSegment>();
        #endregion

        #region Public Properties
        public string StandardName
        {
            get { return m_strStandardName; }
            set { m_strStandardName = value; }
        }

        public double EStartFrequency
        {
            get { return m_dEStartFrequency; }
            set { m_dEStartFrequency = value; }
        }

        public double HStartFrequency
        {
            get { return m_dHStartFrequency; }
            set { m_dHStartFrequency = value; }
        }

        public int EFieldSegmentsCount
        {
            get { return m_lstEFieldSegments.Count; }
        }

        public int HFieldSegmentsCount
        {
            get { return m_lstHFieldSegments.Count; }
        }
        #endregion

        #region Public Methods
        public void AddEFieldSegment(CStandardSegment Segment) { m_lstEFieldSegments.Add(Segment); }
        public void AddHFieldSegment(CStandardSegment Segment) { m_lstHFieldSegments.Add(Segment); }
        public CStandardSegment GetEFieldSegment(int Index) { return m_lstEFieldSegments[Index]; }
        public CStandardSegment GetHFieldSegment(int Index) { return m_lstHFieldSegments[Index]; }
        #endregion
    }

    /// <summary>
    /// One segment of a reference level curve, ending at Frequency: the level there is
    /// Value * f^Steepness.
    /// </summary>
    public class CStandardSegment
    {
        #region Private Variables
        private double m_dFrequency;
        private float m_rValue;
        private float m_rSteepness;
        #endregion

        #region Public Properties
        public double Frequency
        {
            get { return m_dFrequency; }
            set { m_dFrequency = value; }
        }

        public float Value
        {
            get { return m_rValue; }
            set { m_rValue = value; }
        }

        public float Steepness
        {
            get { return m_rSteepness; }
            set { m_rSteepness = value; }
        }
        #endregion
    }
}
