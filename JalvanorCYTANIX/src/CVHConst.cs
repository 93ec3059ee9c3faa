namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Row counts and column indices of the values tables built by CValuesHelpers.
	/// </summary>
	public static class CVHConst
	{
		#region Constants

		/// <summary>Rows per sub-dataset in a one-row table.</summary>
		public const int RowsPerContentValues = 1;
		/// <summary>Rows per sub-dataset in a two-row table.</summary>
		public const int RowsPerContentValues2Rows = 2;
		/// <summary>Column indices.</summary>
		public const int ColumnIndex0 = 0, ColumnIndex1 = 1, ColumnIndex2 = 2, ColumnIndex3 = 3, ColumnIndex4 = 4,
			ColumnIndex5 = 5, ColumnIndex6 = 6, ColumnIndex7 = 7, ColumnIndex8 = 8, ColumnIndex9 = 9;

		#endregion
	}
}
