namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Averaging times an NBM-520 offers.
	/// </summary>
	public static class CAverageTimes
	{
		/// <summary>Averaging times in seconds.</summary>
		private static readonly int[] m_anAverageTimes = new int[] { 1, 2, 4, 6, 10, 20, 30, 60, 120, 180, 240, 300, 360, 600, 900, 1200, 1800 };

		/// <summary>
		/// Returns the averaging times (int seconds) with their hh:mm:ss text.
		/// </summary>
		public static CValueDisplayPair[] GetValueDisplayPairs()
		{
			CValueDisplayPair[] aPairs = new CValueDisplayPair[m_anAverageTimes.Length];
			for (int i = 0; i < aPairs.Length; i++)
				aPairs[i] = new CValueDisplayPair(m_anAverageTimes[i], CGeneralHelpers.GetDoubleSecondsAsString(m_anAverageTimes[i]));
			return aPairs;
		}
	}
}
