/*
 * Shows and edits a DocumentData's name, last edit user and last edit date on a WinForms dialog
 * page. The constructor builds the controls, then wires their events: the two text boxes report a
 * pending change on each edit and a possible change when focus leaves, while the date picker
 * reports a change at once. UpdateDialogData copies values one way, chosen by its flag. With false
 * it loads the controls from the data, and with true it stores the controls back into the data. A
 * call made while another is still running returns NoOperation.
 */
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore
{
   /// <summary>
   /// A dialog page that shows and edits a document's name and last edit stamp.
   /// </summary>
   public class DocumentDataPage : CyUserDialogPage
   {
      #region windows elements

      private IContainer components;
      private Label        lbName;
      private GroupBox     gbLastEditStamp;
      private DateTimePicker dtLastEdit;
      private Label        lbDocDate;
      private Label        lbDocOwner;
      private TextBox      tbDocOwner;
      private TextBox      tbName;
      #endregion

      public DocumentDataPage()
      {
         // This must run before the event wiring, because it creates the text boxes and the
         // picker; subscribing first would dereference null fields.
         InitializeComponent();
         // A typed text is taken when its box is left or OK is pressed, as the view page's name is.
         this.tbName.TextChanged += new System.EventHandler(this.OnDialogPageChanging);
         this.tbName.Leave += new System.EventHandler(this.OnDialogPageMayChanged);
         this.tbDocOwner.TextChanged += new System.EventHandler(this.OnDialogPageChanging);
         this.tbDocOwner.Leave += new System.EventHandler(this.OnDialogPageMayChanged);
         this.dtLastEdit.ValueChanged += new System.EventHandler(this.OnDialogPageChanged);
      }

      protected override void Dispose(bool disposing)
      {

         if (disposing)
         {
            if (components != null)
            {
               components.Dispose();
            }
         }
         base.Dispose (disposing);
      }

      protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
      {
         if (updatingDialogData)
         {
            return UpdateDialogDataResult.NoOperation;
         }

         // Any Data that is not a DocumentData, including null, ends here as DataInvalid before
         // the flag is set.
         DocumentData doc_data = Data as DocumentData;
         if (def.ISNULL (doc_data))
         {
            return UpdateDialogDataResult.DataInvalid;
         }

         updatingDialogData = true;
         UpdateDialogDataResult result;
         try
         {

         if (updateDialogData == false)
         {
            this.tbName.Text     = doc_data.Name;
            this.tbDocOwner.Text = doc_data.LastEditUser;
            // DateTimePicker throws ArgumentOutOfRangeException for a date outside its
            // MinDate..MaxDate range.
            this.dtLastEdit.Value = doc_data.LastEditDate;

            result = UpdateDialogDataResult.DialogUpdated;
         }
         else
         {
            doc_data.Name         = this.tbName.Text;
            doc_data.LastEditUser = this.tbDocOwner.Text;
            doc_data.LastEditDate = this.dtLastEdit.Value;
            result                = UpdateDialogDataResult.DataValidated;
         }

         }
         finally
         {
            // The flag is cleared on every exit, including when an exception is thrown above.
            updatingDialogData = false;
         }
         return result;
      }

    #region Windows Form Designer generated code

    /// <summary>
      /// Erforderliche Methode zur Unterstützung des Designers - nicht mit einem
      /// Code-Editor ändern.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DocumentDataPage));
         this.lbName = new System.Windows.Forms.Label();
         this.gbLastEditStamp = new System.Windows.Forms.GroupBox();
         this.dtLastEdit = new System.Windows.Forms.DateTimePicker();
         this.lbDocDate = new System.Windows.Forms.Label();
         this.tbDocOwner = new System.Windows.Forms.TextBox();
         this.tbName = new System.Windows.Forms.TextBox();
         this.lbDocOwner = new System.Windows.Forms.Label();
         this.gbLastEditStamp.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
         this.SuspendLayout();
         // 
         // lbName
         // 
         resources.ApplyResources(this.lbName, "lbName");
         this.lbName.Name = "lbName";
         // 
         // gbLastEditStamp
         // 
         this.gbLastEditStamp.Controls.Add(this.lbDocOwner);
         this.gbLastEditStamp.Controls.Add(this.tbDocOwner);
         this.gbLastEditStamp.Controls.Add(this.lbDocDate);
         this.gbLastEditStamp.Controls.Add(this.dtLastEdit);
         resources.ApplyResources(this.gbLastEditStamp, "gbLastEditStamp");
         this.gbLastEditStamp.Name = "gbLastEditStamp";
         this.gbLastEditStamp.TabStop = false;
         // 
         // dtLastEdit
         // 
         resources.ApplyResources(this.dtLastEdit, "dtLastEdit");
         this.dtLastEdit.Name = "dtLastEdit";
         // 
         // lbDocDate
         // 
         resources.ApplyResources(this.lbDocDate, "lbDocDate");
         this.lbDocDate.Name = "lbDocDate";
         // 
         // tbDocOwner
         // 
         resources.ApplyResources(this.tbDocOwner, "tbDocOwner");
         this.tbDocOwner.Name = "tbDocOwner";
         // 
         // tbName
         // 
         resources.ApplyResources(this.tbName, "tbName");
         this.tbName.Name = "tbName";
         // 
         // lbDocOwner
         // 
         resources.ApplyResources(this.lbDocOwner, "lbDocOwner");
         this.lbDocOwner.Name = "lbDocOwner";
         // 
         // DocumentDataPage
         // 
         this.Controls.Add(this.tbName);
         this.Controls.Add(this.gbLastEditStamp);
         this.Controls.Add(this.lbName);
         this.Name = "DocumentDataPage";
         resources.ApplyResources(this, "$this");
         this.gbLastEditStamp.ResumeLayout(false);
         this.gbLastEditStamp.PerformLayout();
         ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
         this.ResumeLayout(false);
         this.PerformLayout();

      }
    #endregion
   }
}
