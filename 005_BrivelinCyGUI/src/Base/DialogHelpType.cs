using System;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Must match ICyDialogHelpProvider.HelpFile and HelpPage.
	/// </summary>
	public enum DialogHelpType
    {
        /// <summary>
        /// Specifies a file location that directly leads to an html page
        /// </summary>
        HtmlPage,
        /// <summary>
        /// Specifies a help file containing content
        /// </summary>
        Content,
        /// <summary>
        /// Opens the help search and the help index.
        /// </summary>
        Search,
        Index
    }
}
