/*
 * Loads AECPlus feature switches from an XML file in the plug-in's Data folder and exposes them as
 * public boolean fields. ReadXmlSettings checks that the file exists, loads it and passes the
 * document to ParseDocument. ParseDocument descends through the matching root element to
 * ParseRootNode and then to ParseSettingsNode. A switch is turned on just by its element being
 * present; element values and attributes are not read. Each level catches its own exceptions, logs
 * the stack trace and stops parsing at that level.
 */
using System;
using System.Xml;
using System.IO;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.GlobalSettings
{
  /// <summary>
  /// This class stores the global settings of AECPlus that are stored
  /// in an XML file.
  /// </summary>
  public class XmlSettings
  {
    /// <summary>
    /// All flags start false and are only ever set to true, so a flag stays false when its element
    /// is absent, and reading the file again never clears a flag.
    /// </summary>
    public bool beta_activatePanel;

    public bool beta_activatePanelOutput;

    public bool beta_activatePanelSwitcher;

    public bool beta_activatePanelQualitySymbols;

    public bool beta_activateDoubleRoof;

    public bool beta_activateTennonJoint;

    public bool beta_activateDovetailJoint;

    public bool beta_activateCantileverJoint;

    public bool beta_activateScarfJoint;


    public XmlSettings()
    {
    }

    /// <param name="readSettings">reads settings, if true</param>
    public XmlSettings(bool readSettings)
    {
      // With readSettings false, or when the file is missing or fails to load, every flag keeps
      // its default of false.
      if (readSettings)
      {
        bool b0 = ReadXmlSettings();
      }
    }

    /// <summary>
    /// Walks the top-level nodes and parses each element whose name matches the root text. This
    /// method returns true after parsing and false on an error, and ReadXmlSettings passes that on.
    /// </summary>
    private bool ParseDocument(XmlDocument doc)
    {
      try
      {
        if (doc.HasChildNodes)
        {
          foreach (XmlNode childNode in doc.ChildNodes)
          {
            if (childNode.NodeType == XmlNodeType.Element)
            {
              if (childNode.Name == L.stL(2046))
              {
                // ParseRootNode catches and logs its own exceptions, so a failure below the root
                // element still lets this method return true.
                ParseRootNode(childNode);
              }
            }
          }
        }
        return true;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        return false;
      }
    }

    private void ParseRootNode(XmlNode parentNode)
    {
      try
      {
        foreach (XmlNode node0 in parentNode.ChildNodes)
        {
          if (node0.NodeType == XmlNodeType.Element)
          {
            if (node0.Name == L.stL(2047))
            {
              // Each matching settings element is parsed in turn, so flags found in several such
              // elements accumulate.
              ParseSettingsNode(node0);
            }
          }
        }
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    private void ParseSettingsNode(XmlNode parentNode)
    {
      try
      {
        foreach (XmlNode node in parentNode.ChildNodes)
        {
          if (node.NodeType == XmlNodeType.Element)
          {
            // BETA
            if (node.Name == L.stL(2048))
            {
              // Matching is by element name only, so a duplicated element just sets the same flag
              // again.
              beta_activatePanel = true;
            }
            else if (node.Name == L.stL(2049))
            {
              beta_activatePanelOutput = true;
            }
            else if (node.Name == L.stL(2050))
            {
              beta_activatePanelSwitcher = true;
            }
            else if (node.Name == L.stL(2051))
            {
              beta_activatePanelQualitySymbols = true;
            }
            else if (node.Name == L.stL(2052))
            {
              beta_activateDoubleRoof = true;
            }
            else if (node.Name == L.stL(2053))
            {
              beta_activateTennonJoint = true;
            }
            else if (node.Name == L.stL(2054))
            {
              beta_activateDovetailJoint = true;
            }
            else if (node.Name == L.stL(2055))
            {
              beta_activateCantileverJoint = true;
            }
            else if (node.Name == L.stL(2056))
            {
              beta_activateScarfJoint = true;
            }
          }
        }
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }


    public bool ReadXmlSettings()
    {
      try
      {
        string p = GlobalConfig.AppPlugInPath;
        string file = L.stL(2045);
        // The file is looked up as the plug-in path, then a Data subfolder, then the file name; a
        // missing file returns false without logging anything.
        string sFilename = p + @"\Data\" + file;
        if (!File.Exists(sFilename))
        {
          return false;
        }
        XmlDocument xDoc = new XmlDocument();
        // With no resolver, Load does not fetch external DTDs or entities that the file refers to.
        xDoc.XmlResolver = null;
        xDoc.Load(sFilename);
        return ParseDocument(xDoc);
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        return false;
      }
    }
  }
}
