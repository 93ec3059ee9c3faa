namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Values the device setups and replies use.
	/// </summary>
	public static class EnumDevice
	{
		/// <summary>Restore factory defaults: no or yes, as in the setup's combobox.</summary>
		public enum ERestoreDefaults { EMNO = 0, EMYES = 1 }

		/// <summary>Error codes of the device replies.</summary>
		public enum EErrors { EM_NO_ERROR = 0 }
	}
}
