using System;

namespace Brivelin.CyCore
{
   /// <summary>
   /// A class that wraps a document.
   /// </summary>
   public class DocumentEventArgs : EventArgs
   {

      /// <summary>
      /// The reference is stored as given and may be null.
      /// </summary>
      private Document document;

      public DocumentEventArgs (Document document)
      {
         this.document = document;
      }

      /// <summary>
      /// An instance wrapping a document reference.
      /// </summary>
      public Document Document { get { return this.document; } }

   }
}
