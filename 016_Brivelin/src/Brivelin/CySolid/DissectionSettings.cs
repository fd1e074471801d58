using System.Runtime.Serialization;

using Brivelin.PrilaZo;

namespace Brivelin.CySolid
{
   /// <summary>
   /// Defines settings for the dissection algorithm that splits an open 
   /// shell into valid solids.
   ///	</summary>
   [System.Serializable]
   public class DissectionSettings : System.ICloneable, ICopyable<DissectionSettings>, ISerializable
   {
      public DissectionSettings()
      {
         enabled = true;
         minDissectionVolume = DefaultMinDissectionVolume;
         // The split-mark tolerance starts at the same value as the minimum piece volume, 0.001,
         // rather than at a constant of its own.
         splitMarkTolerance = DefaultMinDissectionVolume;
         optimzationMaxElements = 500;
         optimzationMaxIterations = 1000;
      }

      public DissectionSettings(DissectionSettings source)
      {
         // Copies every field straight from the source, so the copy constructor never reads a
         // property setter; a null source throws before any field is set.
         source.CopyFieldsTo(this);
      }

      /// <summary>
      /// Deserialization constructor; the key names must match those written in GetObjectData or
      /// the stored values cannot be read back.
      /// </summary>
      protected DissectionSettings(SerializationInfo info, StreamingContext context)
      {
         enabled = info.GetBoolean("enabled");
         minDissectionVolume = info.GetDouble("minDissectionVolume");
         splitMarkTolerance = info.GetDouble("splitMarkTolerance");
         optimzationMaxElements = info.GetInt32("optimzationMaxElements");
         optimzationMaxIterations = info.GetInt32("optimzationMaxIterations");
      }

      public bool Enabled
      {
         get { return enabled; }
         set { enabled = value; }
      }

      public double MinDissectionVolume
      {
         get { return minDissectionVolume;  }
         set { minDissectionVolume = value; }
      }

      public double SplitMarkTolerance
      {
         get { return splitMarkTolerance; }
         set { splitMarkTolerance = value; }
      }

      public int OptimzationMaxElements
      {
         get { return optimzationMaxElements; }
         set { optimzationMaxElements = value; }
      }

      public int OptimzationMaxIterations
      {
         get { return optimzationMaxIterations; }
         set { optimzationMaxIterations = value; }
      }

      /// <summary>
      /// Copies internal data values to a destination object.
      /// </summary>
      /// <param name="destination"> A reference to the object to copy the values
      /// of this object into.  If destination is a null reference, the method
      /// throws an ArgumentNullException.</param>	  
      public void CopyValuesTo(DissectionSettings destination)
      {
         if (destination == null)
         {
            throw new BaseArgumentNullException("destination");
         }

         // Copying onto itself would change nothing, so it returns early.
         if ( object.ReferenceEquals( destination, this ) )
         {
            return;
         }

         // Goes through the virtual CopyValuesFrom so a derived class can copy its own extra
         // fields as well.
         destination.CopyValuesFrom(this);
      }

      /// <summary>
      /// Copies internal data values from a source object.
      /// </summary>
      /// <param name="source"> A reference to the object to copy the values
      /// to this object from.  If source is a null reference, the method
      /// throws an ArgumentNullException.</param>	  
      public virtual void CopyValuesFrom(DissectionSettings source)
      {
         if (source == null)
         {
            throw new BaseArgumentNullException("source");
         }

         if ( object.ReferenceEquals( source, this ) )
         {
            return;
         }

         source.CopyFieldsTo(this);
      }

      public virtual object Clone()
      {
         // Always builds a DissectionSettings, so a derived class must override Clone to keep its
         // own type.
         return new DissectionSettings(this);
      }

      /// <summary>
      /// Writes one entry per field; any field added later needs a matching key here, in the
      /// deserialization constructor and in CopyFieldsTo.
      /// </summary>
      public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
      {
         info.AddValue("enabled", enabled);
         info.AddValue("minDissectionVolume", minDissectionVolume);
         info.AddValue("splitMarkTolerance", splitMarkTolerance);
         info.AddValue("optimzationMaxElements", optimzationMaxElements);
         info.AddValue("optimzationMaxIterations", optimzationMaxIterations);
      }

     /// <summary>
      /// Copies the values of this object into the destination object.
      /// </summary>
      private void CopyFieldsTo(DissectionSettings destination)
      {
         destination.enabled = this.enabled;
         destination.minDissectionVolume = this.minDissectionVolume;
         destination.splitMarkTolerance = this.splitMarkTolerance;
         destination.optimzationMaxElements = this.optimzationMaxElements;
         destination.optimzationMaxIterations = this.optimzationMaxIterations;
      }

      bool enabled;

      double minDissectionVolume;
      double splitMarkTolerance;

      int optimzationMaxElements;
      int optimzationMaxIterations;

      public const double DefaultMinDissectionVolume = 0.001;
   }
}
