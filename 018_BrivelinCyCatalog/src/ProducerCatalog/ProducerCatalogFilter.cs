/*
 * Carries search criteria for a producer catalog: the base keeps an ID and a search string given
 * at construction, and the producer filter adds a postal-code range and a filter type. Both
 * postal-code setters left-pad with zeros so each bound has at least five characters.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Design;

using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Collections;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls.CatalogTreeView;

namespace Brivelin.CyCatalog.ProducerCatalog
{
  public abstract class ProducerCatalogFilter
  {
    private string m_sID               = string.Empty;
    private string m_sSearchString     = string.Empty;

    public ProducerCatalogFilter( string id, string Searchstring)
    {
      m_sSearchString = Searchstring;
      m_sID = id;
    }

    public string ID
    {
      get
      {
        return this.m_sID;
      }
      set
      {
        this.m_sID = value;
      }
    }

    public string SearchString
    {
      get
      {
        return this.m_sSearchString;
      }
      set
      {
        m_sSearchString = value;
      }
    }
  }

  public class ProducerCatalogFilterProducer : ProducerCatalogFilter
  {
    /// <summary>
    /// Starts empty; only the setter pads, so the constructor's empty value stays empty until a
    /// value is assigned.
    /// </summary>
    private string m_sLowerPostalCode;
    private string m_sUpperPostalCode;
    private ProducerFilterType m_Type;

    public ProducerCatalogFilterProducer( string id, string searchString)
    : base( id, searchString)
    {
      m_sLowerPostalCode    = string.Empty;
      m_sUpperPostalCode    = string.Empty;
    }

    public string LowerPostalCode
    {
      get
      {
        return this.m_sLowerPostalCode;
      }
      set
      {
        m_sLowerPostalCode = value;
        // Pads on the left to five characters, e.g. "123" becomes "00123"; longer values are kept
        // unchanged, and a null value throws at Length.
        while(m_sLowerPostalCode.Length < 5)
        {
          m_sLowerPostalCode = m_sLowerPostalCode.Insert(0,"0");
        }
      }
    }

    public string UpperPostalCode
    {
      get
      {
        return this.m_sUpperPostalCode;
      }
      set
      {
        m_sUpperPostalCode = value;
        // Same padding as the lower bound, e.g. "7" becomes "00007".
        while(m_sUpperPostalCode.Length < 5)
        {
          m_sUpperPostalCode = m_sUpperPostalCode.Insert(0,"0");
        }
      }
    }

    public ProducerFilterType Type
    {
      get
      {
        return this.m_Type;
      }
      set
      {
        this.m_Type = value;
      }
    }
  }
}
