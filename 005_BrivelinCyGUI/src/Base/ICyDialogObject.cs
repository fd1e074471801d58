using System.Collections.Generic;
using System.Collections;
using System.Windows.Forms;


namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// Provides basic dialog object communication methods
    /// </summary>
    public interface ICyDialogObject : ICyDialogService
    {
        /// <summary>
        /// Gets name of instanced type according to the requested name case
        /// </summary>
        string GetTypeName(TypeNameCase nameCase);

        /// <summary>
        /// Prepares page dialog intializes each data object and scans page dialog for necessary preparations. 
        /// </summary>
        IList PreparePageDialog(CyDialogPageArgs args);

        /// <summary>
        /// Add created pages to dialog
        /// </summary>
        IList AddDialogPages(CyDialogPageArgs args);

        /// <summary>
        /// Gets a copied list of data object maintained by dialog or passes a request to parent dialog object
        /// </summary>
        IList GetDataFromObject(bool deepCopyDataObjects);

        /// <summary>
        ///  Applies dialog data to modifed data objects or passes a request to parent dialog object
        /// </summary>
        bool ApplyDataToObject(IList modifiedDataObjects, CyDialogChangeEventArgs eventArgs);

        /// <summary>
        /// Applies dialog data to modifed data object or passes a request to parent dialog object
        /// </summary>
        bool ApplyDataToObject(CyDialogData modifiedData, CyDialogChangeEventArgs eventArgs);

        /// <summary>
        /// Initializes dialog for update
        /// </summary>
        bool InitializeUpdate();

        /// <summary>
        /// Finalizes dialog update
        /// </summary>
        void FinalizeUpdate(bool initializeResult);

        /// <summary>
        /// Gets a value indicating whether there are fellow objects
        /// </summary>
        bool HasFellowObjects { get; }

        /// <summary>
        /// Gets a list of fellow objects
        /// </summary>
        CyDialogFellowObjectList FellowObjects { get; }
    }
}
