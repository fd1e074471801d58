using System;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
  /// <summary>
  /// The CustomHatch drawing table is the definition for a named CustomHatch table, containing a
  /// collection of customHatches. It can be read or written to by the application configuration
  /// resources for the purpose of keeping formatting consistency between product releases and versions.
  /// <remarks>
  /// The CustomHatch drawing table holds its customHatches in a BaseList collection container.
  /// Linked Type(s): {<see cref="BaseList&lt; T &gt;">BaseList &lt; T &gt;</see>}
  /// Linked CLS(s): {<see cref="CustomHatch">CustomHatch</see>}
  /// </remarks>
  /// </summary>
  public class CustomHatchTable : ICloneable, ISerializable
  {
    /// <summary>
    /// The constructor for CustomHatchTable.
    /// </summary>
    public CustomHatchTable() 
    {
    }

    /// <summary>
    /// The constructor for CustomHatchTable. Initializes the name of the custom hatch
    /// table to the value in the given parameter.
    /// </summary>
    public CustomHatchTable(string name)
    {
      m_name = name;
    }

    /// <summary>
    /// The constructor for CustomHatchTable. Creates a new CustomHatch drawing table
    /// and initializes the values in the instance by calling the CopyValuesFrom() method
    /// on the given parameter, source, which is an object containing default values of
    /// type CustomHatchTable.
    /// </summary>
    public CustomHatchTable(CustomHatchTable source)
    {
      // CopyValuesTo writes into this instance's list, which the field initializer has already
      // created.
      this.CopyValuesFrom(source);
    }

    #region Serialization Support //

    /// <summary> 
    /// Constructor that supports serialization/deserialization.
    /// </summary>
    protected CustomHatchTable(SerializationInfo info, StreamingContext context)
    {
      // The as cast gives null when the stored value has another type, so the list may be null
      // after deserializing.
      m_customHatchList = info.GetValue("CustomHatchList", typeof(BaseList<CustomHatch>)) as BaseList<CustomHatch>;
      m_name = info.GetString("Name");
    }

    #endregion Serialization Support //


    #region Cloning Implementations //

    /// <summary>
    /// Method required by ICloneable to return a new instance of a cloned object.
    /// </summary>
    public object Clone()
    {
      // Both clones copy the values through the copy constructor, so the two clone methods give
      // the same result.
      return new CustomHatchTable(this);
    } // End of method 'Clone'

    /// <summary>
    /// Method implemented for the purpose of cloning a state to support
    /// the undo and redo implementation.
    /// </summary>
    public object CloneUndo()
    {
      return new CustomHatchTable(this);
    } // End of method 'CloneUndo'

    #endregion Cloning Implementations //


    /// <summary>
    /// Method to support copying values to another object of the same type.
    /// Note that the use of this function is pointless unless the user of the
    /// function has a prior instantiated object to copy into.  Can't copy values
    /// to an object that is NULLED out does't do anything.
    /// Parameters:
    /// des - the destination object where the values will be copied to.
    /// </summary>
    public void CopyValuesTo(CustomHatchTable des)
    {
      try
      {
        // The name is set before the list is copied; if the list copy throws, the name has still
        // been changed and the error is only logged.
        des.m_name = m_name;
        des.m_customHatchList.CopyValuesFrom(m_customHatchList);
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Debug);
      }
    } // End of method 'CopyValuesTo'

    /// <summary>
    /// Method to support copying values from another object of the same type. Note that
    /// the use of this function is pointless unless the user of the function already has an
    /// object instanciated to copy into.  Can't copy values into an object that is NULLED
    /// out does't do anything.
    /// Parameters:
    /// source - the source object to be copied from.
    /// </summary>
    public void CopyValuesFrom(CustomHatchTable source)
    {
      source.CopyValuesTo(this);
    } // End of method 'CopyValuesFrom'


    #region ISerialization Implementation //

    /// <summary>
    ///  Required by the ISerializable interface to get the customHatch table object data.
    ///  Parameters:
    ///  info - the serialization data.
    ///  context - the streaming context.
    /// </summary>
    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue("CustomHatchList", m_customHatchList);
      info.AddValue("Name", m_name);
    } // End of method 'GetObjectData'

    #endregion ISerialization Implementation //

    #region Parameters //

    /// <summary>
    /// Gets/sets the collection of customHatchs that this customHatchTable value object contains.
    /// </summary>
    public BaseList<CustomHatch> CHatchList
    {
      get { return m_customHatchList; }
      set { m_customHatchList = value; }
    }

    /// <summary>
    /// Gets/sets the name of this customHatchTable value object.
    /// </summary>
    public string Name
    {
      get { return m_name; }
      set { m_name = value; }
    }

    #endregion Parameters //


    #region Configuration Methods //

    /// <summary>
    /// Method to read CustomHatch drawing table defaults from the application
    /// configuration resources.
    /// Parameters:
    /// configCategory - the configuration resources to the node category that holds the
    /// values for reading.
    /// </summary>
    public bool ReadFromConfig(CyConfigCategory configCategory)
    {
      try
      {
        // A category with no options counts as nothing to read and leaves the table unchanged.
        if ((configCategory == null) || (configCategory.Options.Count < 1))
        {
          return false;
        }

        bool bSuccess = true;
        CyConfigOption co = configCategory.Options["Name"];
        if ((co != null) && (co.Value != null))
        {
          m_name = co.Value as string;
        }
        else
        {
          bSuccess = false;
        }

        // The list is cleared before reading, so existing entries are replaced, not merged.
        if (m_customHatchList != null)
        {
          m_customHatchList.Clear();
          CyGUI.Base.CyDialogDefaultsEventArgs da = null;
          // Entries are read from subcategories CHatch1, CHatch2 and so on, and reading stops at
          // the first missing number, so a gap hides every later entry.
          for (int i = 1; ; i++)
          {
            da = new CyGUI.Base.CyDialogDefaultsEventArgs();
            da.ConfigCategory = configCategory.Categories["CHatch" + i.ToString(), false];
            if (da.ConfigCategory != null)
            {
              CustomHatch entry = new CustomHatch();
              if (entry.ReadDefaults(da) == true)
              {
                m_customHatchList.Add(entry);
                // A later good entry sets the result back to true, so the value returned reflects
                // the last entry read, not all of them.
                bSuccess = true;
              }
              else
              {
                /// When One Entry Goes Wrong Like This One Of Many Entries,
                /// We Must Declare The Un-Readiness For The Reading Of The Custom Hatch Table. //
                bSuccess = false;
              }
            }
            if (da.ConfigCategory == null) break;
          } // End of for loop going through the number of items that contain custom hatches //
        } // End of customHatchList check for ninning //

        return bSuccess;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Debug);
        return false; // False indicates Failure To Read Defaults
      }
    } // End of method 'ReadFromConfig'

    /// <summary>
    /// Method to write CustomHatch drawing table defaults to the application
    /// configuration resources.
    /// Parameters:
    /// configCategory - the configuration resources to assocaite them with the same category as the component.
    /// </summary>
    public bool WriteToConfig(CyConfigCategory configCategory)
    {
      try
      {
        if (configCategory == null)
        {
          return false;
        }

        bool bSuccess = true;
        CyConfigOption co = configCategory.Options["Name", true];
        if (co != null)
        {
          co.Value = m_name;
        }
        else
        {
          bSuccess = false;
        }

        if (m_customHatchList != null)
        {
          int categoryCount = 1;
          foreach (CustomHatch mountForWrite in m_customHatchList)
          {
            CyGUI.Base.CyDialogDefaultsEventArgs da = new CyGUI.Base.CyDialogDefaultsEventArgs();

            // Make sure that the category for the file does write out to the registry //
            da.ConfigCategory = configCategory.Categories["CHatch" + categoryCount.ToString(), true];
            if (da.ConfigCategory != null)
            {
              // Each write overwrites the result, so only the last entry decides the value
              // returned.
              bSuccess = mountForWrite.WriteDefaults(da);
            }

            categoryCount++;
          }
        }

        return bSuccess;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Debug);
        return false; // False indicates Failure To Write Defaults
      }
    } // End of method 'WriteToConfig'

    #endregion Configuration Methods //

    /// <summary>
    /// Method used to find the reference to a specific CustomHatch within
    /// from the collection of the CustomHatch table.
    /// </summary>
    public CustomHatch Find(CustomHatch cHatch)
    {
      try
      {
        foreach (CustomHatch entry in m_customHatchList)
        {
          // Uses CustomHatch.Equals, so the entry held in the table is returned, not the argument.
          if (entry.Equals(cHatch))
          {
            return entry;
          }
        }

        return null;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Debug);
        return null;
      }
    } // End of method 'Find(CustomHatch)'

    #region Instance Data //

    private string m_name = String.Empty;
    private BaseList<CustomHatch> m_customHatchList = new BaseList<CustomHatch>();

    #endregion Instance Data //
  } // End of class 'CustomHatchTable'
} // End of namespace 'Brivelin.CyGUI.Drawing.CustomHatches'
