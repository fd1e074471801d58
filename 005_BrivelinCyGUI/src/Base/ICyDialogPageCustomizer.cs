using System.Drawing;

namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// Customizes the text and images of the pages it adds. pageIndex ranges from 0 to PageCount
    /// minus 1.
    /// </summary>
    public interface ICyDialogPageCustomizer
    {
        /// <summary>
        /// Gets the page count to add
        /// </summary>
        int PageCount { get; }

        /// <summary>
        /// Customizes the specified page text
        /// </summary>
        void CustomizeText(int pageIndex, string text);

        /// <summary>
        /// Customizes the specified list and tree image
        /// </summary>
        void CustomizeImage(int pageIndex, Image listImage, Image treeImage);
    }
}
