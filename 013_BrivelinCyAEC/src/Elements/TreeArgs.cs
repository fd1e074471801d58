using System;

using A  = Brivelin.CyAEC;
using C  = Brivelin.CyCore;
using CAE= Brivelin.CyAEC.Elements;
using CAW= Brivelin.CyAEC.Elements.Wall;
using CCatalog =Brivelin.CyCatalog;
using CMCol= Brivelin.CyMath.Collections;
using CS = Brivelin.CySolid;
using CSCol = Brivelin.CySolid.Collections;
using CM = Brivelin.CyMath;
using CMG2D = Brivelin.CyMath.Geo2D;
using CMG3D = Brivelin.CyMath.Geo3D;
using CU = Brivelin.PrilaZo;
using CG = Brivelin.CyGUI;
using CGB = Brivelin.CyGUI.Base;
using CVisu = Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements
{
   /// <summary>
   /// Used as container pto present some parameters of a tree to the aec*Tools
   /// </summary>
   public class TreeArgs
   {
      /// <summary>
      /// Creates a default TreeArg
      /// </summary>
      public static readonly TreeArgs defaultTreeArgs = new TreeArgs(C.Document.UndoMode.CreateItem,false,true, false);
      
      /// <summary>
      /// All values are set once in the constructor and are read-only afterwards.
      /// </summary>
      private C.Document.UndoMode undoMode;
      private Boolean reactive, sendEvents;
      /// <summary>
      /// DealThis is true when the command object itself is to be processed, not only the objects
      /// it works on.
      /// </summary>
      private Boolean dealThis = true;

      /// <param name="undoMode"></param>
      /// <param name="reactive"></param>
      /// <param name="dealThis">true when the command object itself is to deal</param>
      /// <param name="sendEvents"></param>
      public TreeArgs(C.Document.UndoMode undoMode, Boolean reactive, Boolean dealThis, Boolean sendEvents)
      {
         this.undoMode = undoMode;
         this.reactive = reactive;
         this.dealThis = dealThis;
         this.sendEvents = sendEvents;
      }
      
      public C.Document.UndoMode UndoMode
      {
         get {return this.undoMode;}
      }

      public Boolean DealThis
      {
         get {return this.dealThis;}
      }

      /// <summary>
      /// true when the processToolstarts an reaction pocess
      /// </summary>
      public Boolean Reactive
      {
         get {return this.reactive;}
      }

      public Boolean SendEvents
      {
         get { return this.sendEvents; }
      }

   }
}
