/*
 * Creates one ResourceManager over this assembly's resources the first time it is needed and
 * exposes message strings as static read-only properties, each looked up by its own key. Every
 * string getter goes through the ResourceManager property, so the first string read builds the
 * manager. Culture is shared static state read by each lookup, so setting it changes the language
 * of all later messages, such as the exception texts Text3DList throws.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Resources;
using System.Globalization;
using A;

namespace Brivelin.MeltaBex.Collections
{
  static class SystemResources
  {
    /// <summary>
    /// Stays null until the ResourceManager getter first runs, then holds that one instance for the
    /// rest of the process.
    /// </summary>
    static ResourceManager resourceManager;
    /// <summary>
    /// Null by default; ResourceManager.GetString treats a null culture as the current UI culture.
    /// </summary>
    static CultureInfo resourceCulture;

    [SuppressMessage("Microsoft.Design", "CA1811:AvoidUncalledPrivateCode")]
    internal static ResourceManager ResourceManager
    {
      get
      {
        // No lock is taken, so two threads reading this at once may each build a manager, and the
        // later assignment is the one kept.
        if(object.ReferenceEquals(resourceManager, null))
        {
          // The manager is fully built in a local before it is stored, so the field never holds a
          // partly built instance.
          ResourceManager temp = new ResourceManager(LN.L(230028), typeof(SystemResources).Assembly);
          resourceManager = temp;
        }
        return resourceManager;
      }
    }

    [SuppressMessage("Microsoft.Design", "CA1811:AvoidUncalledPrivateCode")]
    internal static CultureInfo Culture
    {
      get
      {
        return resourceCulture;
      }
      set
      {
        // Being static, this choice applies to every caller in the process, not only the caller
        // that set it.
        resourceCulture = value;
      }
    }

    internal static string Array
    {
      // GetString returns null when the resource set has no entry under this key, so callers can
      // receive a null message.
      get { return ResourceManager.GetString("Array", resourceCulture); }
    }

    internal static string ArrayIndex
    {
      get { return ResourceManager.GetString("ArrayIndex", resourceCulture); }
    }

    internal static string Capacity
    {
      get { return ResourceManager.GetString("Capacity", resourceCulture); }
    }

    internal static string Collection
    {
      get { return ResourceManager.GetString("Collection", resourceCulture); }
    }

    internal static string LowerBoundOfTarget
    {
      get { return ResourceManager.GetString("LowerBoundOfTarget", resourceCulture); }
    }

    internal static string ArgumentOutOfRange_SmallCapacity
    {
      get { return ResourceManager.GetString("ArgumentOutOfRange_SmallCapacity", resourceCulture); }
    }

    internal static string Exception_ArrayRankMustBeOne
    {
      get { return ResourceManager.GetString("Exception_ArrayRankMustBeOne", resourceCulture); }
    }

    internal static string Exception_NotNonNegativeNumber
    {
      get { return ResourceManager.GetString("Exception_NotNonNegativeNumber", resourceCulture); }
    }

    internal static string Exception_NotValidIndex
    {
      get { return ResourceManager.GetString("Exception_NotValidIndex", resourceCulture); }
    }

    internal static string Exception_InsufficientSpaceInArray
    {
      get { return ResourceManager.GetString("Exception_InsufficientSpaceInArray", resourceCulture); }
    }

    internal static string Exception_NotGreaterNumber
    {
      get { return ResourceManager.GetString("Exception_NotGreaterNumber", resourceCulture); }
    }

    internal static string Exception_NotUpperNumber
    {
      get { return ResourceManager.GetString("Exception_NotUpperNumber", resourceCulture); }
    }

    internal static string Exception_Index
    {
      get { return ResourceManager.GetString("Exception_Index", resourceCulture); }
    }

    internal static string Exception_Count
    {
      get { return ResourceManager.GetString("Exception_Count", resourceCulture); }
    }

    internal static string Exception_OutOfRange
    {
      get { return ResourceManager.GetString("Exception_OutOfRange", resourceCulture); }
    }

    internal static string InvalidOperation_InvalidOperationOnEnumeration
    {
      get { return ResourceManager.GetString("InvalidOperation_InvalidOperationOnEnumeration", resourceCulture); }
    }

    internal static string InvalidOperation_EnumerationChanged
    {
      get { return ResourceManager.GetString("InvalidOperation_EnumerationChanged", resourceCulture); }
    }

    /// <summary>
    /// Text3DList uses this text when enabling IsUnique finds an element that appears twice.
    /// </summary>
    internal static string InvalidOperation_NonUniqueElement
    {
      get { return ResourceManager.GetString("InvalidOperation_NonUniqueElement", resourceCulture); }
    }

    internal static string NotSupported_ReadOnlyCollection
    {
      get { return ResourceManager.GetString("NotSupported_ReadOnlyCollection", resourceCulture); }
    }

    /// <summary>
    /// Text3DList uses this text when an added, inserted or assigned element is already in a list
    /// that requires uniqueness.
    /// </summary>
    internal static string NotSupported_SetAttempt
    {
      get { return ResourceManager.GetString("NotSupported_SetAttempt", resourceCulture); }
    }
  } //SystemResources
} //namespace Brivelin.MeltaBex.Collections
