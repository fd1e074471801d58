/*
 * Bit flags for the folder list toolbar buttons, combined with |. The values are 1, 2, 4, 16 and
 * 32, so bit 8 is unused.
 */
using System;

namespace Brivelin.CyGUI.Controls
{
    [Flags]
	public enum FolderListBoxToolbarFlags
	{
        None        = 0x00,
        AddFolder   = 0x01,
        RemoveFolder= 0x02,
        MoveUp      = 0x04,
        MoveDown    = 0x10,
        CheckFolders= 0x20
	}
}
