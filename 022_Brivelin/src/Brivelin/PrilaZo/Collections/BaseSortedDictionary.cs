/*
 * Extends SortedDictionary with a version number, a copy constructor and custom serialization.
 * GetObjectData writes the version and the entry count, then one key entry and one value entry for
 * each position in sorted order. The protected constructor reads those entries back by the same
 * names and indices and re-adds each pair, so the two sides must change together. Clone goes
 * through the copy constructor, which carries the version over and re-adds every pair.
 */
namespace Brivelin.PrilaZo.Collections
{
  using System;
  using System.Collections.Generic;
  using System.Runtime.Serialization;
  using System.Security.Permissions;

  [Serializable]
  public class BaseSortedDictionary<TKey, TValue> : SortedDictionary<TKey, TValue>
    , ICloneable
    , ISerializable
  {
    #region Private Member Constants

    private const int InitialValue = 0;
    private const string KeyFormat = @"bsdk{0}";
    private const string ValueFormat = @"bsdv{0}";

    #endregion

    #region Private Member Fields

    /// <summary>
    /// Carried through copies and serialization; the DataVersion setter only lets it grow.
    /// </summary>
    private int dataVersion;

    #endregion

    #region Constructors

    public BaseSortedDictionary()
    {
      dataVersion = InitialValue;
    }

    /// <summary>
    /// Builds the copy with the default key comparer and adds the source's pairs one at a time.
    /// Keys and values are copied as references, so entries of reference type are shared with the
    /// source.
    /// </summary>
    public BaseSortedDictionary(
      BaseSortedDictionary<TKey, TValue> source
      )
    {
      if (source == null)
      {
        throw new BaseArgumentNullException(A.PC.L(18586));
      }

      dataVersion = source.dataVersion;

      using (SortedDictionary<TKey, TValue>.Enumerator enumerator =
        source.GetEnumerator())
      {
        while (enumerator.MoveNext())
        {
          KeyValuePair<TKey, TValue> pair = enumerator.Current;

          Add(pair.Key, pair.Value);
        }
      }
    }

    #region ISerializable

    protected BaseSortedDictionary(SerializationInfo info,
      StreamingContext context)
    {
      try
      {
        dataVersion = info.GetInt32(A.PC.L(21813));

        int count = info.GetInt32(A.PC.L(17175));

        Type keyType = typeof(TKey);
        Type valueType = typeof(TValue);

        // Reads the entries for indices 0 to count - 1. A missing entry, a failed cast or a
        // duplicate key makes GetValue, the cast or Add throw, and control passes to the catch.
        for (int index = InitialValue; index < count; index++)
        {
          base.Add(
            (TKey)info.GetValue(string.Format(A.PC.L(22047), index),
              keyType),
            (TValue)info.GetValue(string.Format(A.PC.L(22062), index),
              valueType)
            );
        }
      }
      catch (Exception ex)
      {
        // Any failure is logged and then rethrown, so deserialization never yields a partly filled
        // dictionary.
        Logging.Log(this, A.PC.L(21964), ex, LoggingType.ExceptionCaught);
        Logging.LogSerilizationData(this, info, context);
        throw;
      }
    }

    #endregion

    #endregion

    #region Public Methods

    #region ICloneable

    /// <summary>
    /// Gets a copy of this BaseSortedDictionary object.
    /// </summary>
    /// <returns>A copy of this BaseSortedDictionary object.</returns>
    public virtual object Clone()
    {
      // Always builds the base type, so a derived class must override this to be cloned as itself.
      return new BaseSortedDictionary<TKey, TValue>(this);
    }

    #endregion

    #region ISerializable

    [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.SerializationFormatter)]
    public virtual void GetObjectData(SerializationInfo info,
      StreamingContext context)
    {
      info.AddValue(A.PC.L(21813), dataVersion);
      info.AddValue(A.PC.L(17175), Count);

      int index = InitialValue;

      using (SortedDictionary<TKey, TValue>.Enumerator enumerator =
        GetEnumerator())
      {
        while (enumerator.MoveNext())
        {
          KeyValuePair<TKey, TValue> pair = enumerator.Current;

          info.AddValue(string.Format(A.PC.L(22047), index), pair.Key);
          info.AddValue(string.Format(A.PC.L(22062), index), pair.Value);

          index++;
        }
      }
    }

    #endregion

    #endregion

    #region Protected Properties

    protected int DataVersion
    {
      get
      {
        return dataVersion;
      }
      set
      {
        // Keeps the larger value: with 5 stored, setting 3 leaves 5 and setting 7 stores 7.
        dataVersion = value > dataVersion ? value : dataVersion;
      }
    }

    #endregion
  }
}
