namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// A value and the text shown for it in a Combobox.
	/// </summary>
	public class CValueDisplayPair
	{
		#region Construction

		/// <summary>
		/// Pairs Value with its Display text.
		/// </summary>
		public CValueDisplayPair(object Value, string Display)
		{
			this.Value = Value;
			this.Display = Display;
		}

		#endregion

		#region Properties

		/// <summary>The value.</summary>
		public object Value { get; }
		/// <summary>The text shown.</summary>
		public string Display { get; }

		/// <summary>The text shown.</summary>
		public override string ToString()
		{
			return Display;
		}

		#endregion
	}
}
