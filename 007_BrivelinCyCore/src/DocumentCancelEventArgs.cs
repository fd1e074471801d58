using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;

using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore
{
   /// <summary>
   /// A class that wraps a document that requests a cancelable opperation.
   /// </summary>
   public class DocumentCancelEventArgs : CancelEventArgs
   {

      /// <summary>
      /// Keeps the document whose operation may be cancelled through the inherited Cancel flag.
      /// </summary>
      private Document document;
      /// <summary>
      /// Gives handlers a place to collect exceptions. Neither value is checked for null.
      /// </summary>
      private ExceptionStack bugStack;

      public DocumentCancelEventArgs (Document document, ExceptionStack bugStack)
      {

         this.document = document;
         this.bugStack = bugStack;
      }

      /// <summary>
      /// An instance wrapping a document reference.
      /// </summary>
      public Document Document
      {

         get 
         {
            return this.document;
         }
      }

      public ExceptionStack BugStack
      {
         get
         {
            return this.bugStack;
         }
      }
   }
}
