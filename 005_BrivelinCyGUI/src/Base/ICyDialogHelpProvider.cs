/*
 * Describes where a dialog's help lives: a file, a page and the DialogHelpType.
 */
namespace Brivelin.CyGUI.Base
{
	public interface ICyDialogHelpProvider
	{
        string HelpFile { get; }
        string HelpPage { get; }
        DialogHelpType HelpType { get; }
	}
}
