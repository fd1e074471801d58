/*
 * Holds three switches that decide which parts the printout includes: the data sheet, the input
 * data and the calculation protocol. ConvertDetail in PsiTherm3DItem overwrites all three from the
 * settings it is given.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Printout
{
    /// <summary>
    /// Helper class for printing
    /// </summary>
    public class PrintoutSettings
    {
        // members
        private bool printWithDataSheet = true;
        /// <summary>
        /// All three default to true, so a fresh instance prints every part until ConvertDetail
        /// copies the detail's choices.
        /// </summary>
        private bool printWithInputData = true;
        private bool printWithCalcProtocol = true;

		/// <summary>
		/// Constructor
		/// </summary>
        public PrintoutSettings()
        {
        }

		/// <summary>
		/// PrintWithDataSheet
		/// </summary>
        public bool PrintWithDataSheet
        {
            get
            {
                return printWithDataSheet;
            }
            set
            {
                printWithDataSheet = value;
            }
        }

		/// <summary>
		/// PrintWithInputData
		/// </summary>
        public bool PrintWithInputData
        {
            get
            {
                return printWithInputData;
            }
            set
            {
                printWithInputData = value;
            }
        }

		/// <summary>
		/// PrintWithCalcProtocol
		/// </summary>
        public bool PrintWithCalcProtocol
        {
            get
            {
                return printWithCalcProtocol;
            }
            set
            {
                printWithCalcProtocol = value;
            }
        }
    }
}
