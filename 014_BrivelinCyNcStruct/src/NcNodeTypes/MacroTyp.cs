namespace Brivelin.CyNcStruct.NcNodeTypes {
	//==========================================================
	// MacroTyp
	//==========================================================

	/// <summary> Represents the structure for macro types. </summary>
	public struct MacroTyp {

		/// <summary> Indicates the beginning of the type sequence. </summary>
		public const int eBEGIN = 20000;

		/// <summary>
		/// Macro codes start at 20000, above every machining code, so the two sets never share a
		/// value.
		/// </summary>
		public const int eGROUP = 20001;

		public const int eCNC = 20002;

		public const int eEND = 9999;

	}
}
