// stand-in: the program's table of tool keys and message names is in no file; each member is its
// own name, and LocalSVRM gives the name back.
namespace Brivelin.CyApp
{
    /// <summary>
    /// stand-in: tool keys and message names (each member its own name).
    /// </summary>
    internal static class Util
    {
        internal const string CAMERACTRL_POPUP_ID = "CAMERACTRL_POPUP_ID";
        internal const string CAMERA_VIEW_ID = "CAMERA_VIEW_ID";
        internal const string CATEGORY_ID = "CATEGORY_ID";
        internal const string CLOSE_ERROR_MESSAGE_ID = "CLOSE_ERROR_MESSAGE_ID";
        internal const string CNC_ENABLE_ID = "CNC_ENABLE_ID";
        internal const string HIDE_DEFAULT_TAB_INFO_ID = "HIDE_DEFAULT_TAB_INFO_ID";
        internal const string NEW_2D_ERROR_MESSAGE_ID = "NEW_2D_ERROR_MESSAGE_ID";
        internal const string NEW_3D_ERROR_MESSAGE_ID = "NEW_3D_ERROR_MESSAGE_ID";
        internal const string NEW_3D_FULLSCREEN_ERROR_MESSAGE_ID = "NEW_3D_FULLSCREEN_ERROR_MESSAGE_ID";
        internal const string NEW_DOCUMENT_ERROR_MESSAGE_ID = "NEW_DOCUMENT_ERROR_MESSAGE_ID";
        internal const string OPEN_DOCUMENT_ERROR_MESSAGE_ID = "OPEN_DOCUMENT_ERROR_MESSAGE_ID";
        internal const string OPEN_DOCUMENT_FAILED_ERROR_MESSAGE_ID = "OPEN_DOCUMENT_FAILED_ERROR_MESSAGE_ID";
        internal const string SAVE_ALL_ERROR_MESSAGE_ID = "SAVE_ALL_ERROR_MESSAGE_ID";
        internal const string SAVE_ERROR_MESSAGE_ID = "SAVE_ERROR_MESSAGE_ID";
        internal const string SCREENGRAB_TOOL_ID = "SCREENGRAB_TOOL_ID";
        internal const string SCRUB_TIME_ID = "SCRUB_TIME_ID";
        internal const string SET_NEW_DOCUMENT_ERROR_MESSAGE_ID = "SET_NEW_DOCUMENT_ERROR_MESSAGE_ID";
        internal const string SHOW_DEFAULT_TAB_INFO_ID = "SHOW_DEFAULT_TAB_INFO_ID";
        internal const string TAB_INFO_ID = "TAB_INFO_ID";
        internal const string TOOLBAR_ERROR_MESSAGE_ID = "TOOLBAR_ERROR_MESSAGE_ID";
        // the undo drop-down: the tool EnableUndoButton looks up through Str.Res(8499)
        internal static readonly string UNDO_BUTTON_ID = Str.Res(8499);
        internal const string UNDO_COUNT_TEXT_TEMPLATE_ID = "UNDO_COUNT_TEXT_TEMPLATE_ID";
        internal const string UNDO_ID = "UNDO_ID";
        internal const string UNDO_MANY_ITEM_TEXT_ID = "UNDO_MANY_ITEM_TEXT_ID";
        internal const string UNDO_MENU_ID = "UNDO_MENU_ID";
        internal const string VIEW_ID = "VIEW_ID";
        internal const string ZOOM_IN_BUTTON_ID = "ZOOM_IN_BUTTON_ID";
        internal const string ZOOM_OUT_BUTTON_ID = "ZOOM_OUT_BUTTON_ID";
        internal const string listBoxSoftKeyUndoID = "listBoxSoftKeyUndoID";

        /// <summary>
        /// stand-in: the localized text of a key; gives the key back.
        /// </summary>
        internal static string LocalSVRM(string id)
        {
            return id;
        }
    }
}
