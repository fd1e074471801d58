using System.Globalization;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The members of the language dialog its callers and its own code use.
	/// </summary>
	public partial class ChoseLanguageDlg
	{
		// The registry value of the chosen language, and the program's own language, which is
		// always offered (the values of MDIParent's cREG_VALUE_LANGUAGE and cDEFAULT_LANGUAGE).
		private const string RegistryString = "Language";
		private const string c_learnLanguage = "de-DE";
		// stand-in: the list's text of a culture (the program's own format is in no file).
		private const string c_cultureFormat = "{1} ({0})";

		// The designer names of the controls and their resource keys.
		private const string bttnOK_Name = "bttnOK";
		private const string RS_bttnOK = bttnOK_Name;
		private const string lstboxLanguages_Name = "lstboxLanguages";
		private const string lblChooseLanguage_Name = "lblChooseLanguage";
		private const string RS_lblChooseLanguage = lblChooseLanguage_Name;
		private const string chkboxDoNotDetectCultureAutomatically_Name = "chkboxDoNotDetectCultureAutomatically";
		private const string RS_chkboxDoNotDetectCultureAutomatically = chkboxDoNotDetectCultureAutomatically_Name;
		private const string RS_Form = "$this";
		private const string WND_ChosenLanguageDlg_Name = "ChoseLanguageDlg";

		/// <summary>
		/// The culture picked in the list, or null.
		/// </summary>
		internal CultureInfo SelectedLanguage
		{
			get { return culture; }
		}

		/// <summary>
		/// True when the user asked not to be asked again (the dialog's check box).
		/// </summary>
		internal bool HasChosenOnce
		{
			get { return DoNotDetectCultureAutomatically; }
		}
	}
}
