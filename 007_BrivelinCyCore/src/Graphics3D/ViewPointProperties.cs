using System;
using System.Runtime.Serialization;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Graphics3D {
   /// <summary>
   /// Dialog data for view points that also adds its own properties page to a dialog.
   /// </summary>
   [Serializable]
   public class ViewPointProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider {

      private BaseObjectCollList deletedViewPoints = new BaseObjectCollList();

      #region Constructor
      public ViewPointProperties()
         : base(typeof(BViewPoint), 0) {
      }

      /// <summary>
      /// Copy constructor; a null source throws.
      /// </summary>
      public ViewPointProperties(ViewPointProperties source)
         : base(source) {
         if (source == null) {
            throw new BaseArgumentNullException(A.UA.L(9099));
         }
         ObjectName = source.ObjectName;
      }
      #endregion
      #region Serialize
      protected ViewPointProperties(SerializationInfo info, StreamingContext context)
         : base(info, context) {
      }
      #endregion
      #region ICloneable
      #region Method: CopyValuesTo

      /// <summary>
      /// Copies all the values of this instance to a given destination instance.
      /// </summary>
      /// <param name="destination">The target instance that shall receive the values of this instance.</param>
      public override void CopyValuesTo(CyDialogData destination) {
         // Copies only the object name, and only into another ViewPointProperties; other targets
         // are left unchanged.
         if (destination is ViewPointProperties) {
            (destination as ViewPointProperties).ObjectName = objectName;
         }
      }
      #endregion
      #region Method: Clone
      /// <summary>
      /// Creates a deep copy of this instance.
      /// </summary>
      public override object Clone() {
         return new ViewPointProperties(this);
      }
      #endregion
      #endregion
      #region ICyDialogPageProvider
      /// <summary>
      /// Adds the dialog pages to the dialog.
      /// This method is called on the event AddPage of a CyDialog
      /// </summary>
      /// <param name="args">
      /// Instance of CyDialogPageArgs describing the position an parent of the dialog page nodes.
      /// </param>
      /// <returns>
      /// TRUE if dialog pages has been added.
      /// FALSE if no dialog pages has been added.
      /// </returns>
      public bool AddDialogPages(CyDialogPageArgs args) {
         // A null argument adds no page and returns false.
         if (args == null) {
            return false;
         }
         ViewPointPropertiesPage page = new ViewPointPropertiesPage();
         // The page edits this instance directly, not a copy.
         page.SetDataReference(this);
         page.ListImage = ResourceHelper.LoadBitmap(A.UA.L(119740));

         // The page goes under the parent node when there is one, otherwise at the top level of
         // the container.
         if (args.ParentPageNode != null) {
            CyPageNode pNode = args.ParentPageNode.PageNodes.Add(page);
         } else {
            CyPageNode pNode = args.PageContainer.PageNodes.Add(page);
         }

         return true;
      }
      #endregion

      #region ICyDialogDefaultsProvider Members

      /// <summary>
      /// Neither default method reads or writes anything; both always return false.
      /// </summary>
      public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs) {
         return false;
      }

      public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs) {
         return false;
      }

      #endregion
   }
}
