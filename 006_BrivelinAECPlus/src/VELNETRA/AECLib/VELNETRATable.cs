/*
 * Builds an in-memory XML document of fixed lookup tables and finds single tables in it by two
 * keys. The constructor creates a root element and then calls each table builder. Every builder
 * creates one table element with an index and a resource-derived name, fills it with head and r
 * elements through AddTable, and appends it to the root. AddTable turns a short element-like
 * string into a real element by scanning its characters itself; AddAttribute sets the table's own
 * attributes directly. FindTable runs a query over the finished document and returns null instead
 * of throwing when the match count is not exactly one.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.Globalization;
using System.Xml;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus;
using Brivelin.PrilaZo;
using ResourceHelper = Brivelin.AECPlus.ResourceHelper;

namespace VELNETRA.AECLib
{
  /// <summary>
  /// Holds one table document for its whole lifetime. The table builders are private and only the
  /// constructor calls them, so nothing in this class adds or removes tables afterwards; only a
  /// caller editing the XmlDocument returned by Document can change what lookups see.
  /// </summary>
  internal class VELNETRATable
  {
    /// <summary>
    /// Every element and attribute is created from this document. XmlDocument does not let a node
    /// made by one document be inserted into another, which is why AddTable and AddAttribute always
    /// go through mDoc.
    /// </summary>
    private XmlDocument mDoc;
    /// <summary>
    /// The single root element; each table builder appends its finished table here, so all tables
    /// sit directly beneath it.
    /// </summary>
    private XmlNode mTables;
    /// <summary>
    /// Fallback values for a failed parse. Both literals denote the same double, 1e99, and
    /// StringToDouble returns the second one, so an unreadable number yields a very large finite
    /// value rather than NaN.
    /// </summary>
    private double[] mNaN = { 1e99, 1e+99 };
    private NumberFormatInfo mnFmt;
    /// <summary>
    /// Read only by the constructor. Field initializers run before the constructor body, so with
    /// this false value the '.'-separator format is never built and mnFmt remains null.
    /// </summary>
    private bool mForceCulture = false;

    /// <summary>
    /// Builds the whole document eagerly: every table, row and resource lookup is done here, and
    /// later FindTable calls only query the result.
    /// </summary>
    public VELNETRATable()
    {
      if (mForceCulture)
      {
        mnFmt = new NumberFormatInfo();
        mnFmt.NumberDecimalSeparator = ".";
      }

      // Create XML table document and Root
      mDoc = new XmlDocument();
      // The XML declaration has to be the first child of the document, so it is appended before
      // the root element. XmlDocument refuses a declaration placed after the document element.
      XmlNode container = mDoc.CreateXmlDeclaration("1.0", "UTF-8", null);
      XmlNode p = mDoc.AppendChild(container);
      // The root is attached to the document before any table exists. Each builder then appends to
      // an element that is already in the tree, so a table can be found by a query as soon as its
      // builder returns.
      mTables = mDoc.CreateElement("root");
      XmlNode n = mDoc.AppendChild(mTables);

      // Put tables in the document.
      AddWHAverageGasDensityByPath();
      AddWHAverageGasDensityByType();
      AddWHCalculateMethod();
      AddWallInsultionThermalPropertyByPath();
      AddWallInsulationThermalPropertyByType();
      AddWindowOverallUValue();
      AddWindowShadingCoefficient();
      AddWindowSolarClassificationContribution();
      AddWindowVisibleTransmittance();
      AddHTAMaxAirCirculation();
      AddHTAMaxHighSetPointTemperature();
      AddHTBateryPower();
      AddHTCHV();
      AddHTCOP();
      AddHTEER();
      AddHTEfficiency();
      AddHTFactor();
      AddHTH_Rank();
      AddHTIvalue();
      AddHTIReductionValue();
      AddHTLightEfficiency();
      AddHTLightPowerSpec();
      AddHTMaxCOPforCoolingByTypeAndPath();
      AddHTMaxCOPforHeatingByTypeAndPath();
      AddHTMinMaxEER();
      AddHTMaximumHeatRecoveryEfficiency();
      AddHTOverAllEfficiencyByBoilerType();
      AddHTOverAllEfficiencyByBoilerTypeAndCOP();
      AddHTQCV();
      AddHTSolarContribution();
      AddHTTCV();
      AddHTWarmingByType();
    }

    /// <summary>
    /// The XML document holding all tables.
    /// </summary>
    public XmlDocument Document
    {
      get
      {
        // Returns the live instance, not a copy, so any change a caller makes to it is seen by
        // later FindTable calls on this object.
        return mDoc;
      }
    }

    /// <summary>
    /// Find the single table node matching both keys.
    /// </summary>
    /// <param name="first">The first key of the table.</param>
    /// <param name="second">The second key of the table.</param>
    /// <returns>The table node, or null when none or several match.</returns>
    public XmlNode FindTable(string first, string second)
    {
      // Every failure path goes to the catch below: zero matches, several matches, and any
      // exception SelectNodes raises for an expression it cannot evaluate. That is why the method
      // returns null instead of throwing.
      try
      {
        string query = "";
        // The query is built only by concatenation. For keys A and B it reads QUERY_PREFIX, A,
        // QUERY_CLOSE, QUERY_SEPARATOR, B, QUERY_CLOSE, in that order, with each key inserted
        // exactly as passed and no escaping.
        query = string.Concat("QUERY_PREFIX", first, "QUERY_CLOSE");
        query = string.Concat(query, "QUERY_SEPARATOR", second, "QUERY_CLOSE");
        // SelectNodes evaluates the expression with the document itself as the context node, so a
        // match is not limited to root's direct children.
        XmlNodeList nodes = mDoc.SelectNodes(query);
        // An empty result is treated as an error. The exception thrown here is caught below, and
        // the caller gets null.
        if (nodes.Count == 0)
        {
          throw new Exception(ResourceHelper.GetString("LT_ERR_NO_TABLE"));
        }
        // Several matches are rejected as well. If two tables ever answered the same key pair,
        // this method would return null for that pair instead of picking one.
        if (nodes.Count > 1)
        {
          throw new Exception(ResourceHelper.GetString("LT_ERR_MANY_TABLES"));
        }
        // Reached only when exactly one node matched.
        return nodes[0];
      }
      catch (Exception e)
      {
        // The log entry receives the exception's stack trace, with this instance as the source and
        // Error as the logging type.
        Logging.Log(this, e.StackTrace, LoggingType.Error);
        // Callers must check for null. It covers no match, several matches and a query error
        // alike, and the three cases cannot be told apart from the return value.
        return null;
      }
    }

    /// <summary>
    /// Parse the string version of a double into a double -- Expects a "." value.
    /// </summary>
    /// <param name="N">String version of a double.</param>
    /// <returns>The decoded double.</returns>
    private double StringToDouble(string N)
    {
      try
      {
        // Parses with mnFmt, which the constructor leaves null, so the current culture's decimal
        // and group separators apply. A string such as 1.5 therefore reads as one and a half only
        // under a culture that uses '.' for decimals.
        return Convert.ToDouble(N, mnFmt);
      }
      catch
      {
        // Any exception, such as a FormatException for text like abc, returns 1e99 from mNaN
        // instead of propagating.
        return mNaN[1]; // Never provide a NaN;  The universe should fail.
      }
    }

    /// <summary>
    /// Add a new table node from a string representation.
    /// </summary>
    /// <param name="root">Document to which this node will be appended.</param>
    /// <param name="table">The source data in a semi-delimited fashion.</param>
    private void AddTable(XmlNode root, string table)
    {
      // The catch at the end absorbs any exception from scanning or from element creation and
      // writes it to Trace. A bad string drops only that one head or row, and the calling table
      // builder carries on with its next line.
      try
      {
        //get the attribute name
        NcAttribute a;
        NcAttributeCollection atl;
        int i;
        int n;
        string elem = "";
        // Only text after the first '<' is read, and a string with no '<' adds nothing. Every row
        // string here starts with '<', so the index is 0, and any later '<' inside the quotes is
        // not treated as a start.
        i = table.IndexOf('<');
        if (i < 0)
        {
          return;
        }
        // The element name runs from just after '<' up to the first space or '/'. '>' does not end
        // the name, so a string must put a space or '/' right after it; otherwise the '>' becomes
        // part of the name and CreateElement rejects it later.
        for (n = i + 1; n < table.Length; n++)
        {
          if (table[n] == ' ' || table[n] == '/')
          {
            break;
          }
          else
          {
            elem = elem + table[n];
          }
        }
        // An empty name, as when the '<' is followed directly by a space, means there is no
        // element to create, and the string is ignored.
        if (elem.Length < 1)
        {
          return;
        }
        //go back to the space character
        i += (elem.Length+1);

        //get the tokens
        atl = new NcAttributeCollection();
        // Before this line, i moves from the '<' to the character just after the name. For a
        // string starting with <head c, i goes from 0 to 0 + 4 + 1 = 5, the space, so the token
        // scan never sees the element name.
        StringCollection sc = new StringCollection();
        string tok = "";
        //loop for each character;
        char c;
        // Toggled by every double quote. If a string has an odd number of quotes, the scan ends
        // still inside a quote, and the text after the last quote never becomes a token.
        bool inQuote = false;
        // Tokens are split on space, '/' and '>' outside quotes only; the quote characters are
        // dropped, so a quoted value that contains spaces stays in one token.
        for (n = i; n < table.Length; n++)
        {
          c = table[n];
          if (c == '"')
          {
            inQuote = !inQuote;
            continue;
          }
          if (inQuote)
          {
            // Inside quotes, '<', '>', '=', '/' and spaces are ordinary characters. That is how
            // values such as '<= 0', '0.5 >=' or '12 0.125' reach the attribute intact.
            tok = tok + c;
            continue;
          }
          switch (c)
          {
            case ' ':
            case '/':
            case '>':
              // A token is stored only when a space, '/' or '>' follows it, so any text after the
              // last separator is dropped. The strings here end with ' />', which closes the final
              // token. Consecutive separators give empty tokens, and those are skipped.
              if (tok.Length > 0)
              {
                sc.Add(tok);
              }
              tok = "";
              break;
            default:
              tok = tok + c;
              break;
          }
        }

        //create attributes and put
        foreach (string s in sc)
        {
          // The name/value split uses the first '=', so in a token such as a=b=c the name is "a"
          // and the value is "b=c".
          i = s.IndexOf('=');
          // i >= 1 drops tokens without an '=' (a bare word such as v) and tokens that start with
          // '=', such as =x.
          if (i >= 1)
          {
            // An '=' in the last position means an empty value. For example, c="" scans to the
            // token c=, which fails this test, so an attribute with an empty value cannot be
            // produced here.
            if (i + 1 < s.Length)
            {
              // The name is the text before the first '=' and the value is everything after it.
              // The value includes any spaces kept from inside the quotes, so doubled and trailing
              // spaces in the table strings survive into v and c.
              a = new NcAttribute(s.Substring(0, i), s.Substring(i + 1), false);
              atl.Add(a);
            }
          }
        }

        // A string that yields no attribute, such as <r />, adds no element at all; the row is
        // absent rather than empty.
        if (atl.Count < 1)
        {
          return;
        }



        // CreateElement throws for a name that is not a valid XML name; the catch below then drops
        // the whole string.
        XmlNode node = mDoc.CreateElement(elem);
        foreach (NcAttribute at in atl)
        {
          // Attributes are appended in token order. If two tokens share a name,
          // XmlAttributeCollection.Append removes the earlier attribute and keeps the later value.
          XmlAttribute atr = mDoc.CreateAttribute(at.mName);
          atr.Value = at.mVal;
          node.Attributes.Append(atr);
        }

        // The element goes under the node passed in, which here is always a table element, so head
        // and r become children of their table and not of the root.
        root.AppendChild(node);
      }
      catch (Exception e)
      {
        // Only the message is written to the trace listeners. Nothing is returned to the caller,
        // so a builder cannot tell that one of its rows was lost.
        Trace.WriteLine(e.Message);
      }
    }

    /// <summary>
    /// Create attribute for element and set the value.
    /// </summary>
    /// <param name="N">The XML element.</param>
    /// <param name="A">The name of this attribute.</param>
    /// <param name="V">The value of this attribute.</param>
    private void AddAttribute(XmlNode N, string A, string V)
    {
      // Created through mDoc so the attribute belongs to the same document as N. Unlike AddTable,
      // no string is parsed, so any value, quotes and spaces included, is stored exactly as given.
      XmlAttribute at = mDoc.CreateAttribute(A);
      at.Value = V;
      // Append replaces an existing attribute with the same name, so calling this twice with the
      // same A keeps the last V.
      XmlAttribute node = N.Attributes.Append(at);
    }

    /// <summary>
    /// Builds table 1000 with eight rows, four starting C2 and four starting C3. Within each group
    /// the rows differ in their fourth, fifth and last tokens. As with every table here, the head
    /// string becomes a head element with one c attribute, and each row string becomes an r element
    /// with one v attribute.
    /// </summary>
    private void AddHTAMaxAirCirculation()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      // The thirty-two builders use index values 1000 through 1031, each exactly once, so an index
      // identifies a single table. The values are stored as strings.
      AddAttribute(table, "index", "1000");

      // The name is whatever ResourceHelper.GetString returns for the key while the constructor
      // runs. It is fixed into the attribute then, so later resource changes do not rename a table
      // that is already built.
      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTA_MAX_AIR_CIRCULATION"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a a c\" />");
      // The quoted text is copied unchanged into v, so this row becomes an r element with v set to
      // 'C2 1.0 2.0 1.0 0.25 200'. No number is parsed or range-checked while the table is built.
      AddTable(table, "<r v=\"C2 1.0 2.0 1.0 0.25 200\" />");
      AddTable(table, "<r v=\"C2 1.0 2.0 2.0 0.25 330\" />");
      AddTable(table, "<r v=\"C2 1.0 2.0 1.0 0.375 470\" />");
      AddTable(table, "<r v=\"C2 1.0 2.0 2.0 0.375 830\" />");
      AddTable(table, "<r v=\"C3 1.0 2.0 1.0 0.25 150\" />");
      AddTable(table, "<r v=\"C3 1.0 2.0 2.0 0.25 270\" />");
      AddTable(table, "<r v=\"C3 1.0 2.0 1.0 0.375 360\" />");
      AddTable(table, "<r v=\"C3 1.0 2.0 2.0 0.375 720\" />");

      // The table joins the root only after all its rows are added, so it enters the document
      // complete.
      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTAMaxAirCirculation

    /// <summary>
    /// Builds table 1001 with twelve rows: six starting C32 and six starting C34, and in each group
    /// the third token steps from 1.0 to 6.0. Several rows have runs of spaces inside the quotes,
    /// such as '32   22'; AddTable keeps those spaces in v, so the attribute text is not
    /// normalised.
    /// </summary>
    private void AddHTAMaxHighSetPointTemperature()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1001");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTA_MAX_HIGH_SET_POINT_TEMPERATURE"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3 D4 D5\" />");
      AddTable(table, "<r v=\"C32 1 1.0 20.00 32   22\" />");
      AddTable(table, "<r v=\"C32 1 2.0 19.50 32   22\" />");
      AddTable(table, "<r v=\"C32 1 3.0 19.20 31.5 22\" />");
      AddTable(table, "<r v=\"C32 1 4.0 19.00 31.0 22\" />");
      AddTable(table, "<r v=\"C32 1 5.0 18.2 30.5  22\" />");
      AddTable(table, "<r v=\"C32 1 6.0 18.0 30.4  22\" />");
      AddTable(table, "<r v=\"C34 1 1.0 20.2 37    22\" />");
      AddTable(table, "<r v=\"C34 1 2.0 19.7 36.5  22\" />");
      AddTable(table, "<r v=\"C34 1 3.0 19.4 35.6  22\" />");
      AddTable(table, "<r v=\"C34 1 4.0 19.2 35.5  22\" />");
      AddTable(table, "<r v=\"C34 1 5.0 18.5 34.0  22\" />");
      AddTable(table, "<r v=\"C34 1 6.0 18.2 33.5  22\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTAMaxHighSetPointTemperature

    /// <summary>
    /// Builds table 1002 with seven rows: one C2 row whose third token is 2.0, and six C34 rows
    /// stepping 1.0 to 6.0. AddTable does not require the groups to cover the same third-token
    /// values.
    /// </summary>
    private void AddHTBateryPower()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1002");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTB_PUMP_POWER_BY_PATH"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 B1 2.0 30\" />");
      AddTable(table, "<r v=\"C34 B1 1.0 22.2\" />");
      AddTable(table, "<r v=\"C34 B1 2.0 73.6\" />");
      AddTable(table, "<r v=\"C34 B1 3.0 72.5\" />");
      AddTable(table, "<r v=\"C34 B1 4.0 76.8\" />");
      AddTable(table, "<r v=\"C34 B1 5.0 56.0\" />");
      AddTable(table, "<r v=\"C34 B1 6.0 80.0\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTBateryPower

    /// <summary>
    /// Builds table 1003 with eight rows: two each for C2 and C3, and four for C34. The head lists
    /// six codes and each row carries six tokens. The double space before some final values is kept
    /// in v.
    /// </summary>
    private void AddHTCHV()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1003");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_HV"));

      //2. head table --------------------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a a a D3\" />");
      AddTable(table, "<r v=\"C2 1 1.0 3.0 1.0  0.93\" />");
      AddTable(table, "<r v=\"C2 1 2.0 3.0 12.0 1.8\" />");
      AddTable(table, "<r v=\"C3 1 1.0 3.0 1.0  1.1\" />");
      AddTable(table, "<r v=\"C3 1 2.0 3.0 12.0 2.0\" />");
      AddTable(table, "<r v=\"C34 1 1.0 3.0 1.0  1.3\" />");
      AddTable(table, "<r v=\"C34 1 1.0 3.0 2.0  1.6\" />");
      AddTable(table, "<r v=\"C34 1 2.0 3.0 1.0  1.5\" />");
      AddTable(table, "<r v=\"C34 1 2.0 3.0 2.0  1.7\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTCHV

    /// <summary>
    /// Builds table 1004 with eighteen rows in three groups of six (C2, C3 and C34). Every row has
    /// B1 as its second token, and the third token steps from 1.0 to 6.0 in each group.
    /// </summary>
    private void AddHTCOP()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1004");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_COP"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 B1 1.0 2.80\" />");
      AddTable(table, "<r v=\"C2 B1 2.0 2.93\" />");
      AddTable(table, "<r v=\"C2 B1 3.0 3.31\" />");
      AddTable(table, "<r v=\"C2 B1 4.0 3.16\" />");
      AddTable(table, "<r v=\"C2 B1 5.0 2.35\" />");
      AddTable(table, "<r v=\"C2 B1 6.0 3.40\" />");
      AddTable(table, "<r v=\"C3 B1 1.0 3.70\" />");
      AddTable(table, "<r v=\"C3 B1 2.0 4.19\" />");
      AddTable(table, "<r v=\"C3 B1 3.0 4.00\" />");
      AddTable(table, "<r v=\"C3 B1 4.0 4.55\" />");
      AddTable(table, "<r v=\"C3 B1 5.0 3.82\" />");
      AddTable(table, "<r v=\"C3 B1 6.0 4.60\" />");
      AddTable(table, "<r v=\"C34 B1 1.0 3.30\" />");
      AddTable(table, "<r v=\"C34 B1 2.0 3.59\" />");
      AddTable(table, "<r v=\"C34 B1 3.0 3.62\" />");
      AddTable(table, "<r v=\"C34 B1 4.0 3.78\" />");
      AddTable(table, "<r v=\"C34 B1 5.0 3.12\" />");
      AddTable(table, "<r v=\"C34 B1 6.0 3.70\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTCOP

    /// <summary>
    /// Builds table 1005, laid out like table 1004: B1 rows for C2, C3 and C34, with the third
    /// token stepping 1.0 to 6.0. All six C2 rows carry 8.5 as their last token.
    /// </summary>
    private void AddHTEER()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1005");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_EER"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 B1 1.0 8.5\" />");
      AddTable(table, "<r v=\"C2 B1 2.0 8.5\" />");
      AddTable(table, "<r v=\"C2 B1 3.0 8.5\" />");
      AddTable(table, "<r v=\"C2 B1 4.0 8.5\" />");
      AddTable(table, "<r v=\"C2 B1 5.0 8.5\" />");
      AddTable(table, "<r v=\"C2 B1 6.0 8.5\" />");
      AddTable(table, "<r v=\"C3 B1 1.0 8.9\" />");
      AddTable(table, "<r v=\"C3 B1 2.0 9.8\" />");
      AddTable(table, "<r v=\"C3 B1 3.0 9.5\" />");
      AddTable(table, "<r v=\"C3 B1 4.0 9.5\" />");
      AddTable(table, "<r v=\"C3 B1 5.0 8.9\" />");
      AddTable(table, "<r v=\"C3 B1 6.0 9.95\" />");
      AddTable(table, "<r v=\"C34 B1 1.0 9.1\" />");
      AddTable(table, "<r v=\"C34 B1 2.0 9.5\" />");
      AddTable(table, "<r v=\"C34 B1 3.0 9.2\" />");
      AddTable(table, "<r v=\"C34 B1 4.0 9.5\" />");
      AddTable(table, "<r v=\"C34 B1 5.0 9.5\" />");
      AddTable(table, "<r v=\"C34 B1 6.0 9.5\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTEER

    /// <summary>
    /// Builds table 1006 with six rows: four C3 rows whose third token runs 1.0 to 4.0, one C1 row
    /// at 1.0, and one C34 row at 3.0.
    /// </summary>
    private void AddHTEfficiency()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1006");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_EFFCIENCY"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C3 B1 1.0 3.65\" />");
      AddTable(table, "<r v=\"C3 B1 2.0 3.75\" />");
      AddTable(table, "<r v=\"C3 B1 3.0 3.98\" />");
      AddTable(table, "<r v=\"C3 B1 4.0 4.54\" />");
      AddTable(table, "<r v=\"C1 B1 1.0 8.02\" />");
      AddTable(table, "<r v=\"C34 B1 3.0 9.16\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTEfficiency

  /// <summary>
  /// Builds table 1007 with twenty-four rows that all start 'C2 1.0'. The third token runs 1.0 to
  /// 24.0, and the last token falls steadily from 1.000 to 0.100.
  /// </summary>
  private void AddHTFactor()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1007");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_COOLINGANDHEATINGLOAD_UTILIZATION_FACTOR"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a z\" />");
      AddTable(table, "<r v=\"C2 1.0 1.0 1.000\" />");
      AddTable(table, "<r v=\"C2 1.0 2.0 0.854\" />");
      AddTable(table, "<r v=\"C2 1.0 3.0 0.725\" />");
      AddTable(table, "<r v=\"C2 1.0 4.0 0.610\" />");
      AddTable(table, "<r v=\"C2 1.0 5.0 0.510\" />");
      AddTable(table, "<r v=\"C2 1.0 6.0 0.425\" />");
      AddTable(table, "<r v=\"C2 1.0 7.0 0.357\" />");
      AddTable(table, "<r v=\"C2 1.0 8.0 0.302\" />");
      AddTable(table, "<r v=\"C2 1.0 9.0 0.258\" />");
      AddTable(table, "<r v=\"C2 1.0 10.0 0.222\" />");
      AddTable(table, "<r v=\"C2 1.0 11.0 0.194\" />");
      AddTable(table, "<r v=\"C2 1.0 12.0 0.172\" />");
      AddTable(table, "<r v=\"C2 1.0 13.0 0.155\" />");
      AddTable(table, "<r v=\"C2 1.0 14.0 0.142\" />");
      AddTable(table, "<r v=\"C2 1.0 15.0 0.132\" />");
      AddTable(table, "<r v=\"C2 1.0 16.0 0.124\" />");
      AddTable(table, "<r v=\"C2 1.0 17.0 0.117\" />");
      AddTable(table, "<r v=\"C2 1.0 18.0 0.113\" />");
      AddTable(table, "<r v=\"C2 1.0 19.0 0.109\" />");
      AddTable(table, "<r v=\"C2 1.0 20.0 0.106\" />");
      AddTable(table, "<r v=\"C2 1.0 21.0 0.104\" />");
      AddTable(table, "<r v=\"C2 1.0 22.0 0.102\" />");
      AddTable(table, "<r v=\"C2 1.0 23.0 0.101\" />");
      AddTable(table, "<r v=\"C2 1.0 24.0 0.100\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTFactor

    /// <summary>
    /// Builds table 1008 with sixteen rows, four each for C2, C3, C4 and C34. In every group the
    /// third and fourth tokens form the same four pairs, ending with the pair 60 and 60.00001, and
    /// the last token decreases down the group.
    /// </summary>
    private void AddHTH_Rank()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1008");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_H_RANK"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t A T r\" />");
      AddTable(table, "<r v=\"C2 1.0 0 40 14.9\" />");
      AddTable(table, "<r v=\"C2 1.0 40 46 13.1\" />");
      AddTable(table, "<r v=\"C2 1.0 46 60 11.7\" />");
      AddTable(table, "<r v=\"C2 1.0 60 60.00001 10.6\" />");
      AddTable(table, "<r v=\"C3 1.0 0 40 16.5\" />");
      AddTable(table, "<r v=\"C3 1.0 40 46 14.6\" />");
      AddTable(table, "<r v=\"C3 1.0 46 60 13.1\" />");
      AddTable(table, "<r v=\"C3 1.0 60 60.00001 11.8\" />");
      AddTable(table, "<r v=\"C4 1.0 0 40 17.6\" />");
      AddTable(table, "<r v=\"C4 1.0 40 46 15.5\" />");
      AddTable(table, "<r v=\"C4 1.0 46 60 13.9\" />");
      AddTable(table, "<r v=\"C4 1.0 60 60.00001 12.6\" />");
      AddTable(table, "<r v=\"C34 1.0 0 40 19\" />");
      AddTable(table, "<r v=\"C34 1.0 40 46 16.7\" />");
      AddTable(table, "<r v=\"C34 1.0 46 60 15.1\" />");
      AddTable(table, "<r v=\"C34 1.0 60 60.00001 13.8\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTH_Rank

    /// <summary>
    /// Builds table 1009 with six C34 rows whose third token steps from 1.0 to 6.0. The last token
    /// decreases from row to row, and the double space before it is kept in v.
    /// </summary>
    private void AddHTIvalue()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1009");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_I_VALUE"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a z\" />");
      AddTable(table, "<r v=\"C34 1.0 1.0  0.868751\" />");
      AddTable(table, "<r v=\"C34 1.0 2.0  0.753751\" />");
      AddTable(table, "<r v=\"C34 1.0 3.0  0.642501\" />");
      AddTable(table, "<r v=\"C34 1.0 4.0  0.523124\" />");
      AddTable(table, "<r v=\"C34 1.0 5.0  0.379999\" />");
      AddTable(table, "<r v=\"C34 1.0 6.0  0.234998\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTIvalue

    /// <summary>
    /// Builds table 1010. Its head carries nine codes, with t3 and t4 appearing twice; this causes
    /// no clash, because the whole list is one c attribute value.
    /// </summary>
    private void AddHTIReductionValue()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1010");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_I_VALUE_REDUCTION"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a2 t3 t4 t3 t4 t5 t6\" />");
      // Only the first '<' in the string starts the element. The '<=' here sits inside the quotes,
      // so v becomes 'C1 12 <= 0     0 0 0 0 0 0', with its run of spaces intact.
      AddTable(table, "<r v=\"C1 12 <= 0     0 0 0 0 0 0\" />");
      AddTable(table, "<r v=\"C1 12 0 0.125  2.1875 1.2125 0.125 0.3125 1.5625 2.4375\" />");
      AddTable(table, "<r v=\"C1 12 0.125 0.25 2.8125 1.5625 0.125 0.25 1.5625 2.3875\" />");
      AddTable(table, "<r v=\"C1 12 0.25 0.375 3.625 1.75 0.0625 0 1.4375 2.375\" />");
      AddTable(table, "<r v=\"C1 12 0.375 0.5 3.9375 1.4375 0 0 1.1875 2.375\" />");
      // The '>=' is inside the quotes, so the scan does not treat its '>' as a separator, and it
      // stays part of v.
      AddTable(table, "<r v=\"C1 12 0.5 >= 4.8125 1.4375 0 0 0.8125 2.25\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTIReductionValue

    /// <summary>
    /// Builds table 1011 with thirty-two rows that all start 'C34 1.0'. The third token is written
    /// as the plain integers 1 to 32, unlike the 1.0 style used in other tables. Because v keeps
    /// text as written, '1' and '1.0' are different strings in the attribute.
    /// </summary>
    private void AddHTLightEfficiency()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1011");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_LIGHT_EFFICIENCY"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a z\" />");
      AddTable(table, "<r v=\"C34 1.0 1 0.225261\" />");
      AddTable(table, "<r v=\"C34 1.0 2 0.235261\" />");
      AddTable(table, "<r v=\"C34 1.0 3 0.249761\" />");
      AddTable(table, "<r v=\"C34 1.0 4 0.259761\" />");
      AddTable(table, "<r v=\"C34 1.0 5 0.270761\" />");
      AddTable(table, "<r v=\"C34 1.0 6 0.299761\" />");
      AddTable(table, "<r v=\"C34 1.0 7 0.324761\" />");
      AddTable(table, "<r v=\"C34 1.0 8 0.346261\" />");
      AddTable(table, "<r v=\"C34 1.0 9 0.358761\" />");
      AddTable(table, "<r v=\"C34 1.0 10 0.380761\" />");
      AddTable(table, "<r v=\"C34 1.0 11 0.400761\" />");
      AddTable(table, "<r v=\"C34 1.0 12 0.400761\" />");
      AddTable(table, "<r v=\"C34 1.0 13 0.400760\" />");
      AddTable(table, "<r v=\"C34 1.0 14 0.400761\" />");
      AddTable(table, "<r v=\"C34 1.0 15 0.400761\" />");
      AddTable(table, "<r v=\"C34 1.0 16 0.400261\" />");
      AddTable(table, "<r v=\"C34 1.0 17 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 18 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 19 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 20 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 21 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 22 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 23 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 24 0.390761\" />");
      AddTable(table, "<r v=\"C34 1.0 25 0.361761\" />");
      AddTable(table, "<r v=\"C34 1.0 26 0.349261\" />");
      AddTable(table, "<r v=\"C34 1.0 27 0.335261\" />");
      AddTable(table, "<r v=\"C34 1.0 28 0.333261\" />");
      AddTable(table, "<r v=\"C34 1.0 29 0.326261\" />");
      AddTable(table, "<r v=\"C34 1.0 30 0.313761\" />");
      AddTable(table, "<r v=\"C34 1.0 31 0.306261\" />");
      AddTable(table, "<r v=\"C34 1.0 32 0.295261\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTLightEfficiency

    /// <summary>
    /// Builds table 1012 with five C1 rows. The first and last rows have four tokens, while the
    /// three middle rows have five. AddTable never compares a row's token count with its head, so
    /// rows of different lengths are stored side by side.
    /// </summary>
    private void AddHTLightPowerSpec()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1012");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_LIGHT_POWER_SPEC"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t T z\" />");
      // The '<0' is inside the quotes, so the '<' is kept in v and does not start a second
      // element.
      AddTable(table, "<r v=\"C1 30 <0      0\" />");
      AddTable(table, "<r v=\"C1 30 0 7.5   1\" />");
      AddTable(table, "<r v=\"C1 30 7.5 30  2\" />");
      AddTable(table, "<r v=\"C1 30 30 38.5 3\" />");
      AddTable(table, "<r v=\"C1 30 38.50   4\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTLightPowerSpec

    /// <summary>
    /// Builds table 1013 with eighteen rows: X1 as the second token, C2, C3 and C34 groups, and the
    /// third token stepping 1.0 to 6.0 in each group.
    /// </summary>
    private void AddHTMaxCOPforCoolingByTypeAndPath()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1013");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_MAX_COP_FOR_COOLING_BY_TYPE_AND_PATH"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 X1 1.0 5.26\" />");
      AddTable(table, "<r v=\"C2 X1 2.0 5.50\" />");
      AddTable(table, "<r v=\"C2 X1 3.0 6.99\" />");
      AddTable(table, "<r v=\"C2 X1 4.0 7.02\" />");
      AddTable(table, "<r v=\"C2 X1 5.0 5.46\" />");
      AddTable(table, "<r v=\"C2 X1 6.0 5.62\" />");
      AddTable(table, "<r v=\"C3 X1 1.0 4.99\" />");
      AddTable(table, "<r v=\"C3 X1 2.0 5.25\" />");
      AddTable(table, "<r v=\"C3 X1 3.0 6.70\" />");
      AddTable(table, "<r v=\"C3 X1 4.0 6.69\" />");
      AddTable(table, "<r v=\"C3 X1 5.0 5.14\" />");
      AddTable(table, "<r v=\"C3 X1 6.0 5.47\" />");
      AddTable(table, "<r v=\"C34 X1 1.0 5.26\" />");
      AddTable(table, "<r v=\"C34 X1 2.0 5.09\" />");
      AddTable(table, "<r v=\"C34 X1 3.0 6.75\" />");
      AddTable(table, "<r v=\"C34 X1 4.0 6.76\" />");
      AddTable(table, "<r v=\"C34 X1 5.0 5.36\" />");
      AddTable(table, "<r v=\"C34 X1 6.0 5.61\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTMaxCOPforCoolingByTypeAndPath

    /// <summary>
    /// Builds table 1014 with the same key layout as table 1013, so the two tables pair up row for
    /// row and differ only in their last tokens.
    /// </summary>
    private void AddHTMaxCOPforHeatingByTypeAndPath()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1014");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_MAX_COP_FOR_HEATING_BY_TYPE_AND_PATH"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 X1 1.0 3.61\" />");
      AddTable(table, "<r v=\"C2 X1 2.0 3.22\" />");
      AddTable(table, "<r v=\"C2 X1 3.0 4.64\" />");
      AddTable(table, "<r v=\"C2 X1 4.0 4.83\" />");
      AddTable(table, "<r v=\"C2 X1 5.0 3.29\" />");
      AddTable(table, "<r v=\"C2 X1 6.0 4.19\" />");
      AddTable(table, "<r v=\"C3 X1 1.0 3.48\" />");
      AddTable(table, "<r v=\"C3 X1 2.0 3.09\" />");
      AddTable(table, "<r v=\"C3 X1 3.0 4.47\" />");
      AddTable(table, "<r v=\"C3 X1 4.0 4.67\" />");
      AddTable(table, "<r v=\"C3 X1 5.0 3.10\" />");
      AddTable(table, "<r v=\"C3 X1 6.0 3.23\" />");
      AddTable(table, "<r v=\"C34 X1 1.0 3.79\" />");
      AddTable(table, "<r v=\"C34 X1 2.0 3.73\" />");
      AddTable(table, "<r v=\"C34 X1 3.0 4.80\" />");
      AddTable(table, "<r v=\"C34 X1 4.0 5.30\" />");
      AddTable(table, "<r v=\"C34 X1 5.0 4.00\" />");
      AddTable(table, "<r v=\"C34 X1 6.0 4.65\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTMaxCOPforHeatingByTypeAndPath

    /// <summary>
    /// Builds table 1015, laid out like table 1005 with B1 rows for C2, C3 and C34 stepping 1.0 to
    /// 6.0. All six C2 rows carry 7.8.
    /// </summary>
    private void AddHTMinMaxEER()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1015");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_MIN_MAX_EER"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 B1 1.0 7.8\" />");
      AddTable(table, "<r v=\"C2 B1 2.0 7.8\" />");
      AddTable(table, "<r v=\"C2 B1 3.0 7.8\" />");
      AddTable(table, "<r v=\"C2 B1 4.0 7.8\" />");
      AddTable(table, "<r v=\"C2 B1 5.0 7.8\" />");
      AddTable(table, "<r v=\"C2 B1 6.0 7.8\" />");
      AddTable(table, "<r v=\"C3 B1 1.0 8.3\" />");
      AddTable(table, "<r v=\"C3 B1 2.0 8.95\" />");
      AddTable(table, "<r v=\"C3 B1 3.0 8.7\" />");
      AddTable(table, "<r v=\"C3 B1 4.0 9.35\" />");
      AddTable(table, "<r v=\"C3 B1 5.0 8.7\" />");
      AddTable(table, "<r v=\"C3 B1 6.0 9.75\" />");
      AddTable(table, "<r v=\"C34 B1 1.0 8.4\" />");
      AddTable(table, "<r v=\"C34 B1 2.0 9.2\" />");
      AddTable(table, "<r v=\"C34 B1 3.0 8.95\" />");
      AddTable(table, "<r v=\"C34 B1 4.0 9.3\" />");
      AddTable(table, "<r v=\"C34 B1 5.0 8.8\" />");
      AddTable(table, "<r v=\"C34 B1 6.0 9.3\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTMinMaxEER

    /// <summary>
    /// Builds table 1016 with six C4 rows. Each value begins 'C4  B1' with two spaces, which v
    /// keeps. The fourth and fifth tokens run as consecutive pairs from 0 10 up to 30 &gt;=.
    /// </summary>
    private void AddHTMaximumHeatRecoveryEfficiency()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1016");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_MAX_HEAT_RECOVERY_EFFICIENCY"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a T r\" />");
      AddTable(table, "<r v=\"C4  B1 1.0 0 10   0\" />");
      AddTable(table, "<r v=\"C4  B1 1.0 10 12   0.5\" />");
      AddTable(table, "<r v=\"C4  B1 1.0 12 15   0.45\" />");
      AddTable(table, "<r v=\"C4  B1 1.0 15 20   0.4\" />");
      AddTable(table, "<r v=\"C4  B1 1.0 20 30   0.35\" />");
      AddTable(table, "<r v=\"C4  B1 1.0 30 >=   0.3\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTMaximumHeatRecoveryEfficiency

    /// <summary>
    /// Builds table 1017 with just three rows, one each for C2, C3 and C34, all with B1 and 1.0.
    /// </summary>
    private void AddHTOverAllEfficiencyByBoilerType()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1017");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_OVER_ALL_EFFICIENCY_BY_BOILER_TYPE"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 B1 1.0 3.55\" />");
      AddTable(table, "<r v=\"C3 B1 1.0 3.74\" />");
      AddTable(table, "<r v=\"C34 B1 1.0 3.84\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTOverAllEfficiencyByBoilerType

    /// <summary>
    /// Builds table 1018 with six 'C34 1.0' rows in pairs. Each of '&lt;= 0', 'max 9' and 'max
    /// &gt;=' appears once with 'ge 3.39' and once with 'lt 3.39'. All of these are kept as text
    /// inside v.
    /// </summary>
    private void AddHTOverAllEfficiencyByBoilerTypeAndCOP()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1018");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_OVER_ALL_EFFICIENCY_BY_BOILER_TYPE_AND_COP"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable (table, "<head c=\"f t t a A r\" />");
      AddTable (table, "<r v=\"C34 1.0 <= 0 ge 3.39 1.05\" />");
      AddTable (table, "<r v=\"C34 1.0 <= 0 lt 3.39 1.2\" />");
      AddTable (table, "<r v=\"C34 1.0 max 9 ge 3.39 1.03\" />");
      AddTable (table, "<r v=\"C34 1.0 max 9 lt 3.39 1.1\" />");
      AddTable (table, "<r v=\"C34 1.0 max >= ge 3.39 1.0\" />");
      AddTable (table, "<r v=\"C34 1.0 max >= lt 3.39 1.02\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTOverAllEfficiencyByBoilerTypeAndCOP

    /// <summary>
    /// Builds table 1019 with twelve rows, four each for C2, C3 and C34. The fifth token is 1.0 or
    /// 12.0 for C2 and C3, but 1.0 or 2.0 for C34.
    /// </summary>
    private void AddHTQCV()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1019");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_QV"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a a a D3\" />");
      AddTable(table, "<r v=\"C2 1 1.0 3.0  1.0 1\" />");
      AddTable(table, "<r v=\"C2 1 1.0 3.0 12.0 1.5\" />");
      AddTable(table, "<r v=\"C2 1 2.0 3.0  1.0 1.7\" />");
      AddTable(table, "<r v=\"C2 1 2.0 3.0 12.0 2.1\" />");
      AddTable(table, "<r v=\"C3 1 1.0 3.0  1.0 1.15\" />");
      AddTable(table, "<r v=\"C3 1 1.0 3.0 12.0 1.6\" />");
      AddTable(table, "<r v=\"C3 1 2.0 3.0  1.0 1.8\" />");
      AddTable(table, "<r v=\"C3 1 2.0 3.0 12.0 2.5\" />");
      AddTable(table, "<r v=\"C34 1 1.0 3.0 1.0 1.3\" />");
      AddTable(table, "<r v=\"C34 1 1.0 3.0 2.0 1.6\" />");
      AddTable(table, "<r v=\"C34 1 2.0 3.0 1.0 1.5\" />");
      AddTable(table, "<r v=\"C34 1 2.0 3.0 2.0 1.8\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTQCV

    /// <summary>
    /// Builds table 1020 with six C23 rows that have L1 as the second token. The third token steps
    /// from 1.0 to 6.0, and each row ends with two value tokens, matching the head codes D3 and D4.
    /// </summary>
    private void AddHTSolarContribution()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1020");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_SOLAR_CONTRIBUTION"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3 D4\" />");
      AddTable(table, "<r v=\"C23 L1 1.0 0.46   0.39\" />");
      AddTable(table, "<r v=\"C23 L1 2.0 0.48   0.41\" />");
      AddTable(table, "<r v=\"C23 L1 3.0 0.51   0.43\" />");
      AddTable(table, "<r v=\"C23 L1 4.0 0.53   0.45\" />");
      AddTable(table, "<r v=\"C23 L1 5.0 0.56   0.48\" />");
      AddTable(table, "<r v=\"C23 L1 6.0 0.58   0.50\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTSolarContribution

    /// <summary>
    /// Builds table 1021 with twelve rows, four each for C2, C3 and C34. In each group the third
    /// and fourth tokens combine 1.0 or 2.0 with 3.0 or 3.5.
    /// </summary>
    private void AddHTTCV()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1021");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_TCV"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a a D3\" />");
      AddTable(table, "<r v=\"C2 1 1.0 3.0 0.3\" />");
      AddTable(table, "<r v=\"C2 1 1.0 3.5 0.54\" />");
      AddTable(table, "<r v=\"C2 1 2.0 3.0 0.41\" />");
      AddTable(table, "<r v=\"C2 1 2.0 3.5 0.73\" />");
      AddTable(table, "<r v=\"C3 1 1.0 3.0 0.46\" />");
      AddTable(table, "<r v=\"C3 1 1.0 3.5 0.81\" />");
      AddTable(table, "<r v=\"C3 1 2.0 3.0 0.65\" />");
      AddTable(table, "<r v=\"C3 1 2.0 3.5 0.75\" />");
      AddTable(table, "<r v=\"C34 1 1.0 3.0 0.5\" />");
      AddTable(table, "<r v=\"C34 1 1.0 3.5 0.98\" />");
      AddTable(table, "<r v=\"C34 1 2.0 3.0 0.65\" />");
      AddTable(table, "<r v=\"C34 1 2.0 3.5 1.08\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTTCV

    /// <summary>
    /// Builds table 1022 with eighteen B1 rows. Some last tokens are negative, such as -1.3, and
    /// the minus sign is stored as part of the text. The C3 and C34 groups carry identical last
    /// tokens row for row.
    /// </summary>
    private void AddHTWarmingByType()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1022");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_HTC_WARMING_BY_TYPE"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable (table, "<head c=\"f t a D3\" />");
      AddTable (table, "<r v=\"C2 B1 1.0 0\" />");
      AddTable (table, "<r v=\"C2 B1 2.0 1.8\" />");
      AddTable (table, "<r v=\"C2 B1 3.0 0.9\" />");
      AddTable (table, "<r v=\"C2 B1 4.0 -1.3\" />");
      AddTable (table, "<r v=\"C2 B1 5.0 0\" />");
      AddTable (table, "<r v=\"C2 B1 6.0 -1.3\" />");
      AddTable (table, "<r v=\"C3 B1 1.0 0.8\" />");
      AddTable (table, "<r v=\"C3 B1 2.0 2.6\" />");
      AddTable (table, "<r v=\"C3 B1 3.0 1.7\" />");
      AddTable (table, "<r v=\"C3 B1 4.0 -0.5\" />");
      AddTable (table, "<r v=\"C3 B1 5.0 0.8\" />");
      AddTable (table, "<r v=\"C3 B1 6.0 -0.5\" />");
      AddTable (table, "<r v=\"C34 B1 1.0 0.8\" />");
      AddTable (table, "<r v=\"C34 B1 2.0 2.6\" />");
      AddTable (table, "<r v=\"C34 B1 3.0 1.7\" />");
      AddTable (table, "<r v=\"C34 B1 4.0 -0.5\" />");
      AddTable (table, "<r v=\"C34 B1 5.0 0.8\" />");
      AddTable (table, "<r v=\"C34 B1 6.0 -0.5\" />");

      XmlNode mus = mTables.AppendChild(table);
    } // void AddHTWarmingByType

    /// <summary>
    /// Builds table 1023, the first table the constructor appends, so it becomes the first table
    /// child of root. It has twenty-four rows, six each for C2, C3, C4 and C34.
    /// </summary>
    private void AddWHAverageGasDensityByPath()
    {
      //
      // Here is the Average Gas Density by Path Table
      // The table is named LT_WH_AVERAGE_GAS_DENSITY
      //

      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1023");

      AddAttribute(table, "name",  ResourceHelper.GetString("LT_WH_AVERAGE_GAS_DENSITY"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a z\" />");
      AddTable(table, "<r v=\"C2 1.0 1.02 0.5\" />");
      AddTable(table, "<r v=\"C2 1.0 2.0  0.58\" />");
      AddTable(table, "<r v=\"C2 1.0 3.0  0.64\" />");
      AddTable(table, "<r v=\"C2 1.0 4.0  0.73\" />");
      AddTable(table, "<r v=\"C2 1.0 5.0  0.82\" />");
      AddTable(table, "<r v=\"C2 1.0 6.0  0.82\" />");
      AddTable(table, "<r v=\"C3 1.0 1.0  0.55\" />");
      AddTable(table, "<r v=\"C3 1.0 2.0  0.58\" />");
      AddTable(table, "<r v=\"C3 1.0 3.0  0.62\" />");
      AddTable(table, "<r v=\"C3 1.0 4.0  0.66\" />");
      AddTable(table, "<r v=\"C3 1.0 5.0  0.71\" />");
      AddTable(table, "<r v=\"C3 1.0 6.0  0.76\" />");
      AddTable(table, "<r v=\"C4 1.0 1.0  0.7\" />");
      AddTable(table, "<r v=\"C4 1.0 2.0  0.73\" />");
      AddTable(table, "<r v=\"C4 1.0 3.0  0.77\" />");
      AddTable(table, "<r v=\"C4 1.0 4.0  0.81\" />");
      AddTable(table, "<r v=\"C4 1.0 5.0  0.85\" />");
      AddTable(table, "<r v=\"C4 1.0 6.0  0.88\" />");
      AddTable(table, "<r v=\"C34 1.0 1.0  0.55\" />");
      AddTable(table, "<r v=\"C34 1.0 2.0  0.55\" />");
      AddTable(table, "<r v=\"C34 1.0 3.0  0.60\" />");
      AddTable(table, "<r v=\"C34 1.0 4.0  0.69\" />");
      AddTable(table, "<r v=\"C34 1.0 5.0  0.80\" />");
      AddTable(table, "<r v=\"C34 1.0 6.0  0.96\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1024 with five rows, one each for C2, C3, C4, C34 and C1, all with H1 as the
    /// second token and 1.0 as the third.
    /// </summary>
    private void AddWHAverageGasDensityByType()
    {
      //
      //The Average Gas Density by Type table
      //The table is named LT_WH_AVERAGE_GAS_DENSITY_BY_BOILER_TYPE
      //

      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1024");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_WH_AVERAGE_GAS_DENSITY_BY_BOILER_TYPE"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a D3\" />");
      AddTable(table, "<r v=\"C2 H1 1.0 0.75\" />");
      AddTable(table, "<r v=\"C3 H1 1.0 0.77\" />");
      AddTable(table, "<r v=\"C4 H1 1.0 0.86\" />");
      AddTable(table, "<r v=\"C34 H1 1.0 0.8\" />");
      AddTable(table, "<r v=\"C1 H1 1.0 0.85\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1025. Its head begins 't f' where most heads begin 'f t', and it ends with a
    /// space inside the quotes. That trailing space, like the one at the end of the last two rows,
    /// is kept in the attribute value.
    /// </summary>
    private void AddWHCalculateMethod()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1025");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_WH_CALCULATE_METHOD"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"t f a2 \" />");
      AddTable(table, "<r v=\"H1 1.0 HA T1 0\" />");
      AddTable(table, "<r v=\"H1 1.0 HH T2C T3C \" />");
      AddTable(table, "<r v=\"H1 1.0 HH T2D T3D \" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1026 with twenty-four rows. For each of C2, C3, C4 and C34, the third token
    /// runs 1 to 3 and the fourth is 1 or 2.
    /// </summary>
    private void AddWallInsultionThermalPropertyByPath()
    {
      //
      // Here is the Wall insulation thermal properties by Type/Path Table
      // The table is named LT_WALL_INSULATION_THERMAL_PROPERTY
      //

      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1026");

      AddAttribute(table, "name", ResourceHelper.GetString("LT_WALL_INSULATION_THERMAL_PROPERTY"));

      //2. table rows and columns ---------------
      // Alloc  0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a a a\" />");
      AddTable(table, "<r v=\"C2 1.0 1 1 0.2754\" />");
      AddTable(table, "<r v=\"C2 1.0 1 2 0.09533\" />");
      AddTable(table, "<r v=\"C2 1.0 2 1 0.4131\" />");
      AddTable(table, "<r v=\"C2 1.0 2 2 0.1429\" />");
      AddTable(table, "<r v=\"C2 1.0 3 1 0.5508\" />");
      AddTable(table, "<r v=\"C2 1.0 3 2 0.1907\" />");
      AddTable(table, "<r v=\"C3 1.0 1 1 0.3011\" />");
      AddTable(table, "<r v=\"C3 1.0 1 2 0.1101\" />");
      AddTable(table, "<r v=\"C3 1.0 2 1 0.4516\" />");
      AddTable(table, "<r v=\"C3 1.0 2 2 0.1651\" />");
      AddTable(table, "<r v=\"C3 1.0 3 1 0.6022\" />");
      AddTable(table, "<r v=\"C3 1.0 3 2 0.2201\" />");
      AddTable(table, "<r v=\"C4 1.0 1 1 0.2051\" />");
      AddTable(table, "<r v=\"C4 1.0 1 2 0.08455\" />");
      AddTable(table, "<r v=\"C4 1.0 2 1 0.3077\" />");
      AddTable(table, "<r v=\"C4 1.0 2 2 0.127\" />");
      AddTable(table, "<r v=\"C4 1.0 3 1 0.4103\" />");
      AddTable(table, "<r v=\"C4 1.0 3 2 0.1693\" />");
      AddTable(table, "<r v=\"C34 1.0 1 1 0.365\" />");
      AddTable(table, "<r v=\"C34 1.0 1 2 0.104\" />");
      AddTable(table, "<r v=\"C34 1.0 2 1 0.448\" />");
      AddTable(table, "<r v=\"C34 1.0 2 2 0.1639\" />");
      // The space after 0.617 is inside the quotes, so v for this row ends with a space.
      AddTable(table, "<r v=\"C34 1.0 3 1 0.617 \" />");
      AddTable(table, "<r v=\"C34 1.0 3 2 0.2261\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1027 with twelve rows. For each of C2, C3, C4 and C34, the third token runs 1
    /// to 3. The first C34 row ends with the value written as 1 rather than 1.0.
    /// </summary>
    private void AddWallInsulationThermalPropertyByType()
    {
      //1. table title and index-----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute (table, "index", "1027");

      AddAttribute (table, "name", ResourceHelper.GetString("LT_WALL_INSULATION_THERMAL_PROPERTY_BY_BOILER_TYPE"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"f t a a\" />");
      AddTable(table, "<r v=\"C2 1.0 1 0.72\" />");
      AddTable(table, "<r v=\"C2 1.0 2 0.68\" />");
      AddTable(table, "<r v=\"C2 1.0 3 0.59\" />");
      AddTable(table, "<r v=\"C3 1.0 1 0.65\" />");
      AddTable(table, "<r v=\"C3 1.0 2 0.59\" />");
      AddTable(table, "<r v=\"C3 1.0 3 0.54\" />");
      AddTable(table, "<r v=\"C4 1.0 1 0.84\" />");
      AddTable(table, "<r v=\"C4 1.0 2 0.78\" />");
      AddTable(table, "<r v=\"C4 1.0 3 0.68\" />");
      AddTable(table, "<r v=\"C34 1.0 1 1\" />");
      AddTable(table, "<r v=\"C34 1.0 2 0.84\" />");
      AddTable(table, "<r v=\"C34 1.0 3 0.75\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1028. Here the first token of each row is a running number from 1 to 19,
    /// followed by a class token and then X1 or X2. Only the last row, numbered 19, carries C1234
    /// and X2.
    /// </summary>
    private void AddWindowOverallUValue()
    {
      //
      //Overall U value of Winder Table
      //The table is named LT_OVERALL_U_VALUE_OF_WINDOW
      //

      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute (table, "index", "1028");

      AddAttribute (table, "name", ResourceHelper.GetString("LT_OVERALL_U_VALUE_OF_WINDOW"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable (table, "<head c=\"a t a2 D3 D4\" />");
      AddTable (table, "<r v=\"1 C2 X1 3.29 3.53\" />");
      AddTable (table, "<r v=\"2 C2 X1 3.40 3.64\" />");
      AddTable (table, "<r v=\"3 C2 X1 3.58 3.82\" />");
      AddTable (table, "<r v=\"4 C3 X1 3.16 3.44\" />");
      AddTable (table, "<r v=\"5 C3 X1 3.27 3.55\" />");
      AddTable (table, "<r v=\"6 C3 X1 3.47 3.75\" />");
      AddTable (table, "<r v=\"7 C23 X1 2.16 2.41\" />");
      AddTable (table, "<r v=\"8 C23 X1 2.36 2.60\" />");
      AddTable (table, "<r v=\"9 C23 X1 2.63 2.86\" />");
      AddTable (table, "<r v=\"10 C4 X1 3.16 3.44\" />");
      AddTable (table, "<r v=\"11 C4 X1 3.27 3.55\" />");
      AddTable (table, "<r v=\"12 C4 X1 3.47 3.75\" />");
      AddTable (table, "<r v=\"13 C234 X1 2.97 3.20\" />");
      AddTable (table, "<r v=\"14 C234 X1 3.09 3.31\" />");
      AddTable (table, "<r v=\"15 C234 X1 3.25 3.49\" />");
      AddTable (table, "<r v=\"16 C1 X1 5.36 5.83\" />");
      AddTable (table, "<r v=\"17 C1 X1 5.54 5.95\" />");
      AddTable (table, "<r v=\"18 C1 X1 5.83 6.31\" />");
      AddTable (table, "<r v=\"19 C1234 X2 5.49 5.85\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1029. Rows are numbered in their first token and grouped by a third token of 2,
    /// 3 or 5, and a final row numbered 97 uses C1234 with X3.
    /// </summary>
    private void AddWindowShadingCoefficient()
    {
      //1. table title and index-----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1029");

      AddAttribute(table, "name",  ResourceHelper.GetString("LT_SHADING_COEFFICIENT_BY_TYPE_AND_GLASS_THICKNESS"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"a t a t0 t1 t1 t1\" />");

      //A == 2
      AddTable(table, "<r v=\"1 C23  2 1.15 1.15 1.13 1.12\" />");
      // AddTable treats '{' as an ordinary character, so v here begins '2 C23  2 {0.85', with the
      // brace and the double space included.
      AddTable(table, "<r v=\"2 C23  2 {0.85 0.69 0.68 0.68\" />");
      AddTable(table, "<r v=\"3 C23  2 {0.99 1.06 0.95 0.80\" />");
      AddTable(table, "<r v=\"4 C23  2 {0.72 0.65 0.65 0.84\" />");
      AddTable(table, "<r v=\"5 C23  2 {0.85 0.91 0.82 0.69\" />");
      AddTable(table, "<r v=\"6 C23  2 {0.61 0.56 0.56 0.72\" />");
      AddTable(table, "<r v=\"7 C23  2 1.56 1.31 1.30 1.28\" />");
      AddTable(table, "<r v=\"8 C23  2 1.60 1.34 1.32 1.30\" />");
      AddTable(table, "<r v=\"9 C23  2 1.09 1.17 1.05 0.88\" />");
      AddTable(table, "<r v=\"10 C23 2 0.98 0.74 0.72 0.74\" />");
      AddTable(table, "<r v=\"11 C23 2 1.10 1.37 1.39 1.37\" />");
      AddTable(table, "<r v=\"12 C23 2 0.93 1.18 1.18 1.14\" />");
      AddTable(table, "<r v=\"13 C23 2 1.07 1.25 1.22 1.01\" />");
      AddTable(table, "<r v=\"14 C23 2 0.84 0.72 0.72 0.90\" />");
      AddTable(table, "<r v=\"15 C23 2 1.24 1.12 1.11 1.08\" />");
      AddTable(table, "<r v=\"16 C23 2 0.62 0.56 0.55 0.54\" />");
      AddTable(table, "<r v=\"17 C1 2  1.15 1.15 1.14 1.12\" />");
      AddTable(table, "<r v=\"18 C1 2  0.83 0.69 0.68 0.63\" />");
      AddTable(table, "<r v=\"19 C1 2  0.97 1.06 0.94 0.78\" />");
      AddTable(table, "<r v=\"20 C1 2  0.68 0.62 0.61 0.76\" />");
      AddTable(table, "<r v=\"21 C1 2  0.84 0.89 0.81 0.67\" />");
      AddTable(table, "<r v=\"22 C1 2  0.60 0.53 0.53 0.70\" />");
      AddTable(table, "<r v=\"23 C1 2  1.16 1.08 1.07 1.06\" />");
      AddTable(table, "<r v=\"24 C1 2  0.98 0.75 0.75 0.75\" />");
      AddTable(table, "<r v=\"25 C1 2  1.07 1.30 1.32 1.30\" />");
      AddTable(table, "<r v=\"26 C1 2  0.82 1.08 1.07 1.05\" />");
      AddTable(table, "<r v=\"27 C1 2  1.05 1.24 1.22 1.13\" />");
      AddTable(table, "<r v=\"28 C1 2  0.87 0.67 0.66 0.63\" />");
      AddTable(table, "<r v=\"29 C1 2  1.15 1.03 1.02 0.99\" />");
      AddTable(table, "<r v=\"30 C234 2  1.04 0.80 0.80 0.77\" />");
      AddTable(table, "<r v=\"31 C234 2  1.00 0.89 0.88 0.86\" />");
      AddTable(table, "<r v=\"32 C234 2  1.52 1.38 1.36 1.34\" />");

      //A == 3
      AddTable(table, "<r v=\"33 C23 3  1.05 1.05 1.04 1.03\" />");
      AddTable(table, "<r v=\"34 C23 3  0.72 0.62 0.62 0.64\" />");
      AddTable(table, "<r v=\"35 C23 3  0.86 0.93 0.85 0.73\" />");
      AddTable(table, "<r v=\"36 C23 3  0.59 0.57 0.56 0.57\" />");
      AddTable(table, "<r v=\"37 C23 3  0.70 0.76 0.69 0.61\" />");
      AddTable(table, "<r v=\"38 C23 3  0.50 0.47 0.47 0.51\" />");
      AddTable(table, "<r v=\"39 C23 3  1.39 1.18 1.17 1.16\" />");
      AddTable(table, "<r v=\"40 C23 3  1.44 1.21 1.20 1.20\" />");
      AddTable(table, "<r v=\"41 C23 3  0.98 1.05 0.94 0.82\" />");
      AddTable(table, "<r v=\"42 C23 3  0.70 0.62 0.62 0.63\" />");
      AddTable(table, "<r v=\"43 C23 3  0.87 0.99 1.01 0.99\" />");
      AddTable(table, "<r v=\"44 C23 3  0.68 0.84 0.84 0.80\" />");
      AddTable(table, "<r v=\"45 C23 3  0.89 0.97 0.95 0.85\" />");
      AddTable(table, "<r v=\"46 C23 3  0.62 0.53 0.51 0.56\" />");
      AddTable(table, "<r v=\"47 C23 3  0.89 0.79 0.79 0.77\" />");
      AddTable(table, "<r v=\"48 C23 3  0.52 0.47 0.46 0.48\" />");
      AddTable(table, "<r v=\"49 C1 3  1.05 1.05 1.04 1.03\" />");
      AddTable(table, "<r v=\"50 C1 3  0.68 0.62 0.62 0.60\" />");
      AddTable(table, "<r v=\"51 C1 3  0.84 0.91 0.82 0.71\" />");
      AddTable(table, "<r v=\"52 C1 3  0.54 0.51 0.50 0.52\" />");
      AddTable(table, "<r v=\"53 C1 3  0.68 0.73 0.66 0.58\" />");
      AddTable(table, "<r v=\"54 C1 3  0.45 0.42 0.42 0.45\" />");
      AddTable(table, "<r v=\"55 C1 3  0.89 0.78 0.77 0.74\" />");
      AddTable(table, "<r v=\"56 C1 3  0.84 0.63 0.63 0.61\" />");
      AddTable(table, "<r v=\"57 C1 3  0.85 0.99 1.00 0.96\" />");
      AddTable(table, "<r v=\"58 C1 3  0.63 0.83 0.83 0.78\" />");
      AddTable(table, "<r v=\"59 C1 3  0.85 0.94 0.92 0.81\" />");
      AddTable(table, "<r v=\"60 C1 3  0.61 0.50 0.49 0.48\" />");
      AddTable(table, "<r v=\"61 C1 3  0.88 0.76 0.75 0.72\" />");
      AddTable(table, "<r v=\"62 C234 3 0.84 0.60 0.60 0.58\" />");
      AddTable(table, "<r v=\"63 C234 3 0.83 0.84 0.81 0.77\" />");
      AddTable(table, "<r v=\"64 C234 3 1.44 1.19 1.18 1.16\" />");

      //A == 5
      AddTable(table, "<r v=\"65 C23 5 0.95 0.95 0.94 0.92\" />");
      AddTable(table, "<r v=\"66 C23 5 0.62 0.56 0.56 0.57\" />");
      AddTable(table, "<r v=\"67 C23 5 0.79 0.89 0.78 0.65\" />");
      AddTable(table, "<r v=\"68 C23 5 0.52 0.48 0.48 0.48\" />");
      AddTable(table, "<r v=\"69 C23 5 0.65 0.70 0.63 0.56\" />");
      AddTable(table, "<r v=\"70 C23 5 0.45 0.43 0.43 0.46\" />");
      AddTable(table, "<r v=\"71 C23 5 1.28 1.06 1.05 1.04\" />");
      AddTable(table, "<r v=\"72 C23 5 1.29 1.08 1.06 1.06\" />");
      AddTable(table, "<r v=\"73 C23 5 0.90 0.99 0.87 0.74\" />");
      AddTable(table, "<r v=\"74 C23 5 0.62 0.56 0.56 0.56\" />");
      AddTable(table, "<r v=\"75 C23 5 0.82 0.93 0.93 0.89\" />");
      AddTable(table, "<r v=\"76 C23 5 0.61 0.76 0.77 0.72\" />");
      AddTable(table, "<r v=\"77 C23 5 0.83 0.90 0.88 0.77\" />");
      AddTable(table, "<r v=\"78 C23 5 0.56 0.47 0.46 0.47\" />");
      AddTable(table, "<r v=\"79 C23 5 0.81 0.72 0.71 0.68\" />");
      AddTable(table, "<r v=\"80 C23 5 0.49 0.44 0.44 0.47\" />");
      AddTable(table, "<r v=\"81 C1 5 0.95 0.95 0.94 0.92\" />");
      AddTable(table, "<r v=\"82 C1 5 0.61 0.56 0.56 0.55\" />");
      AddTable(table, "<r v=\"83 C1 5 0.79 0.84 0.75 0.62\" />");
      AddTable(table, "<r v=\"84 C1 5 0.48 0.44 0.42 0.42\" />");
      AddTable(table, "<r v=\"85 C1 5 0.62 0.68 0.59 0.49}");
      AddTable(table, "<r v=\"86 C1 5 0.39 0.36 0.35 0.36\" />");
      AddTable(table, "<r v=\"87 C1 5 0.84 0.72 0.71 0.67\" />");
      AddTable(table, "<r v=\"88 C1 5 0.81 0.59 0.58 0.54\" />");
      AddTable(table, "<r v=\"89 C1 5 0.80 0.91 0.88 0.80\" />");
      AddTable(table, "<r v=\"90 C1 5 0.58 0.77 0.75 0.68\" />");
      AddTable(table, "<r v=\"91 C1 5 0.80 0.85 0.80 0.68\" />");
      AddTable(table, "<r v=\"92 C1 5 0.55 0.45 0.41 0.39\" />");
      AddTable(table, "<r v=\"93 C1 5 0.83 0.70 0.69 0.64\" />");
      AddTable(table, "<r v=\"94 C234 5 0.60 0.55 0.55 0.57\" />");
      AddTable(table, "<r v=\"95 C234 5 0.79 0.83 0.79 0.70\" />");
      AddTable(table, "<r v=\"96 C234 5 1.20 1.04 1.03 0.99\" />");

      //A == x
      AddTable(table, "<r v=\"97 C1234 X3 0.31 0.45 0.46 0.45\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1030 with four rows. Rows 1 to 3 use C234, with a third token of 2, 3 or 5 and
    /// a fourth of 1. Row 4 uses C123, X4 and 0.9, and its last four tokens equal those of row 1.
    /// </summary>
    private void AddWindowSolarClassificationContribution()
    {
      //1. table title and index-----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1030");

      AddAttribute(table, "name",  ResourceHelper.GetString("LT_SOLAR_CLASSIFICATION_CONTRIBUTION_OF_WINDOW"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"a t a a t0 t0 t0 t0\" />");
      AddTable(table, "<r v=\"1 C234 2 1 0.6 0.57 0.52 0.42\" />");
      AddTable(table, "<r v=\"2 C234 3 1 0.45 0.43 0.4 0.33\" />");
      AddTable(table, "<r v=\"3 C234 5 1 0.32 0.33 0.32 0.28\" />");
      AddTable(table, "<r v=\"4 C123 X4 0.9 0.6 0.57 0.52 0.42\" />");

      XmlNode mus = mTables.AppendChild(table);
    }

    /// <summary>
    /// Builds table 1031 with eleven numbered rows. The C23 and C1 groups cover third tokens 2, 3,
    /// 4 and 5, while C234 covers only 2, 3 and 5.
    /// </summary>
    private void AddWindowVisibleTransmittance()
    {
      //1. table title and index----------------
      XmlNode table = mDoc.CreateElement("table");
      AddAttribute(table, "index", "1031");

      AddAttribute(table, "name",  ResourceHelper.GetString("LT_VISIBLE_TRANSMITTANCE_OF_WINDOW"));

      //2. table rows and columns ---------------
      // Alloc    0  1  2  3  4  5  6  7  8  9
      AddTable(table, "<head c=\"a t a a\" />");
      AddTable(table, "<r v=\"1 C23 2 0.920\" />");
      AddTable(table, "<r v=\"2 C23 3 0.839\" />");
      AddTable(table, "<r v=\"3 C23 4 0.759\" />");
      AddTable(table, "<r v=\"4 C23 5 0.678\" />");
      AddTable(table, "<r v=\"5 C1 2  0.811\" />");
      AddTable(table, "<r v=\"6 C1 3  0.731\" />");
      AddTable(table, "<r v=\"7 C1 4  0.650\" />");
      AddTable(table, "<r v=\"8 C1 5  0.570\" />");
      AddTable(table, "<r v=\"9 C234 2 0.874\" />");
      AddTable(table, "<r v=\"10 C234 3 0.793\" />");
      AddTable(table, "<r v=\"11 C234 5 0.627\" />");

      // This is the last window table the constructor builds, but the HT builders run after it, so
      // this table is not the last child of root.
      XmlNode mus = mTables.AppendChild(table);
    }
  }
}
