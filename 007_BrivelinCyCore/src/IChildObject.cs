using System;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore
{
   /// <summary>
   /// Interface ID-Number: I-54C3552C-FB7B-4A39-8771-CF096EC0BC00
   /// </summary>


   /// <summary>
   /// Interface for members of any object type, that are required to be 
   /// dynamic in data type and number. (Compare BChildren IBaseObjectEnumerable)
   /// </summary>

   public interface IChildObject : IBaseObject, System.ICloneable, System.IComparable
   {
      /// <summary>
      /// Owning object; a child object is always reached through its parent.
      /// </summary>
      IBaseObject Parent { get; }
   }

}
