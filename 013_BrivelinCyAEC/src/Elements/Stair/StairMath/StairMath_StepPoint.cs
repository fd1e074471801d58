/*
 * Defines the points that mark step positions on a stair curve, each with a distance along the
 * curve, a going, a division flag, a step number and a 3D coordinate. Also defines a
 * CollectionBase list of these points. X, Y and Z read and write the components of mKoord
 * directly.
 */
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath;

namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
#region Kalss StepPoint

public class StepPoint  {
   #region ctor
   /// <summary>
   /// default Konstruktor
   /// </summary>
   public StepPoint() {
   }
   /// <summary>
   /// Only z of the coordinate is set here; x and y keep the values of the new Vector3.
   /// </summary>
   public StepPoint(bool IsDiv, double dGoing,double dDistance, double dZ, int stepNum) 
   {
      mGoing = dGoing;
      mDistance = dDistance;
      mIsDiv = IsDiv;
      this.mStepNum = stepNum;
      this.mKoord.z = dZ;
   }
   internal StepPoint(StepPoint copyMe) 
   {
      // The coordinate is cloned, so the copy moves independently. mInvolutePts is not copied and
      // stays null in the copy.
      this.mKoord = copyMe.mKoord.Clone() as Vector3;
      this.mGoing = copyMe.mGoing;
      this.mDistance = copyMe.mDistance;
      this.mIsDiv = copyMe.mIsDiv;
      this.mStepNum = copyMe.mStepNum;
      this.mNumOfDisEle = copyMe.mNumOfDisEle;
   }
   #endregion ctor
   public double mDistance;
   public double mGoing;
   public bool mIsDiv;
   public int mStepNum = -1;
   ///Number of Elements that shall be placed here, if there is any Element inside a stair
   public int mNumOfDisEle = -1;

   public Vector3 mKoord = new Vector3();

   public Vector3List mInvolutePts;

   #region Methoden
   /// <summary>
   /// Clone goes through the copy constructor, so it copies mKoord and omits mInvolutePts the same
   /// way.
   /// </summary>
   public virtual object Clone() {
      return new StepPoint(this);
   }
   #endregion

   public double X {
      get {
         return mKoord.x;
      }
      set {
         mKoord.x = value;
      }
   }
   public double Y {
      get {
         return mKoord.y;
      }
      set {
         mKoord.y = value;
      }
   }
   public double Z {
      get {
         return mKoord.z;
      }
      set {
         mKoord.z = value;
      }
   }
}
#endregion Kalss StepPoint

#region KLasse StepPointCollection
/// <summary>
/// Erstellt eine Collection fur alle Treppenpunkte
/// </summary>
public class StepPointCollection : System.Collections.CollectionBase {
   #region ctor
   public StepPointCollection() {
   }
   #endregion ctor

   #region Methoden
   public int Add(StepPoint p) {
      return base.List.Add(p);
   }
   
   /// <summary>
   /// Adds the same point instances from the other collection, not clones.
   /// </summary>
   public void AddRange(StepPointCollection pcol) {
      foreach (StepPoint item in pcol) {
         base.List.Add(item);
      }
   }
   #endregion Methoden

   #region Eigenschaften
   public StepPoint this[int i] {
      get {
         return (StepPoint)(List[i]);
      }
      set {
         List[i] = value;
      }
   }
   #endregion
}
#endregion KLasse StepPointCollection
}
