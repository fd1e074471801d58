/*
 * Holds the boundary-condition parameter sets and label settings used by the thermal plug-in.
 * Boundary4108Table starts with four fixed entries taken from resource strings. LoadFromXML then
 * appends bc records from an XML file found beside the executable, or in a culture subfolder, and
 * fills Fxlist with fx factor records, making sure entries with Id 0 and -1 exist.
 * Boundary4108Entry and BoundaryFxEntry are plain value holders that are copied field by field.
 * BoundaryDrawProperties chooses which values appear in a boundary label, serializes itself by key
 * name, and reads or writes its settings through a configuration category.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Xml;
using System.Windows.Forms;
using System.Globalization;
using System.Threading;
using System.IO;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements.Boundarys
{
    /// <summary>
    /// Value holder for one boundary type. CopyValuesFrom copies every field one by one, and Clone
    /// and the copy constructor go through it, so a new field must also be added there or copies
    /// will lose it.
    /// </summary>
    public class Boundary4108Entry : System.ICloneable
    {
        public BoundaryType type = BoundaryType.free;
        public Double psiTemp = 20;
        public Double psiRs = 0.13;
        public Double fTemp = 20;
        public Double fRs = 0.25;
        public String name = "";
        public String name2 = "";
        public Color color = Color.Black;

        public Boundary4108Entry()
        {
        }

        public Boundary4108Entry(BoundaryType type, System.String name, System.String name2, Double psiTemp, Double psiRs,
            Double fTemp, Double fRs, Color color)
        {
            this.type = type;
            this.name = name;
            this.name2 = name2;
            this.psiTemp = psiTemp;
            this.psiRs = psiRs;
            this.fTemp = fTemp;
            this.fRs = fRs;
            this.color = color;
        }

        /// <summary>
        /// Goes through CopyValuesFrom, so a null src fails with a NullReferenceException on the
        /// first field access.
        /// </summary>
        public Boundary4108Entry(Boundary4108Entry src)
        {
            this.CopyValuesFrom(src);
        }

        #region ICloneable Member

        /// <summary>
        /// The copy shares nothing that can change, because its fields are value types, immutable
        /// strings and the Color struct.
        /// </summary>
        public object Clone()
        {
            Boundary4108Entry ret = new Boundary4108Entry(this);
            return ret;
        }

        #endregion

        public void CopyValuesFrom(Boundary4108Entry src)
        {
            this.type = src.type;
            this.name = src.name;
            this.name2 = src.name2;
            this.psiTemp = src.psiTemp;
            this.psiRs = src.psiRs;
            this.fTemp = src.fTemp;
            this.fRs = src.fRs;
            this.color = src.color;
        }
        /// <summary>
        /// Mirrors CopyValuesFrom from the target's side, so both directions stay in step when
        /// fields are added.
        /// </summary>
        public void CopyValuesTo(Boundary4108Entry tar)
        {
            tar.CopyValuesFrom(this);
        }
    }

    /// <summary>
    /// One fx factor record read from the fx nodes of the XML file; LoadFromXML relies on Id to
    /// reject duplicates and to find the two required entries.
    /// </summary>
    public class BoundaryFxEntry
    {
        /// <summary>
        /// FREE_DEF and FROM_OUTSIDE hold the Ids 0 and -1, which LoadFromXML adds when the file
        /// does not define them.
        /// </summary>
        public const int FREE_DEF = 0;
        public const int FROM_OUTSIDE = -1;

        

        private string    fShortName;  /* Short RU including any chars, used in ComboBoxes and Dialogs */
        private string    fLongName;   /* Long Name, used for PDF-Report only */
        private double    fFx;         /* Factor to calculate Rsi and Rse */
        private int       fId;         /* Id-Number, entered into the Matrix - should be unique! */
        private int       fCBoIndex;   /* Comboboxindex, only valid when used for comboboxes */

        public BoundaryFxEntry()
        {
            // -1 marks an entry that LoadFromXML has not yet numbered by its position in Fxlist.
            fCBoIndex = -1;
        }

        /// <summary>
        /// This constructor does not run the parameterless one, and CopyValuesFrom skips
        /// ComboIndex, so a copy starts with ComboIndex 0, not -1.
        /// </summary>
        public BoundaryFxEntry(BoundaryFxEntry src)
        {
            this.CopyValuesFrom(src);
        }

        public string ShortName
        {
            get { return fShortName; }
            set { fShortName = value; }
        }

        public string LongName
        {
            get { return fLongName; }
            set { fLongName = value; }
        }

        public double Fx
        {
            get { return fFx; }
            set { fFx = value; }
        }

        public int Id
        {
            get { return fId; }
            set { fId = value; }
        }

        public int ComboIndex
        {
            get { return fCBoIndex; }
            set { fCBoIndex = value; }
        }

        /// <summary>
        /// ComboIndex is left out on purpose of the copy, so the index always reflects the target's
        /// own position in its list.
        /// </summary>
        public void CopyValuesFrom(BoundaryFxEntry src)
        {
            this.ShortName = src.ShortName;
            this.LongName = src.LongName;
            this.Fx = src.Fx;
            this.Id = src.Id;
        }
        
    }
    /// <summary>
    /// Contains the Boundary-Types and their parameters by default are the 4108 Boundary-Types
    /// defined in this table
    /// </summary>
    public class Boundary4108Table
    {
        /// <summary>
        /// Starts with the four constructor entries; LoadFromXML only appends, so each call adds
        /// its bc records again after the existing ones.
        /// </summary>
        public List<Boundary4108Entry> list = new List<Boundary4108Entry>();
        /// <summary>
        /// Filled only by LoadFromXML; Ids in it are unique because a repeated Id is skipped.
        /// </summary>
        public List<BoundaryFxEntry> Fxlist = new List<BoundaryFxEntry>();
        /// <summary>
        /// Replaced by the regions element's current attribute only when the named region node
        /// exists.
        /// </summary>
        public String         region = "NOR";

        /// <summary>
        /// Constructor
        /// </summary>
        public Boundary4108Table() 
        {
            // Add standard entries
			Add(BoundaryType.free,        ResourceHelper.GetString("Boundary.Type.free.ShortName"),    0, 0, 0, 0, Color.Green );
			// Add passes the same string as name and name2, and these standard entries carry zero
			// for all four parameters.
			Add(BoundaryType.outsideFree, ResourceHelper.GetString("Boundary.Type.outsideFree.ShortName"), 0, 0, 0, 0, Color.Green);
			Add(BoundaryType.insideFree,  ResourceHelper.GetString("Boundary.Type.insideFree.ShortName"),  0, 0, 0, 0, Color.Green);
			Add(BoundaryType.adiabat,     ResourceHelper.GetString("Boundary.Type.adiabat.ShortName"),     0, 0, 0, 0, Color.Black);
		}

        /// <summary>
        /// Reads the boundary file and appends its bc records to list and its fx records to Fxlist,
        /// then guarantees the Id 0 and Id -1 fx entries and numbers Fxlist for combo boxes. Errors
        /// in a single record are logged and that record is skipped; any other error ends the load,
        /// and whatever was added before it stays.
        /// </summary>
        public void LoadFromXML()
        {
            CultureInfo oldCI = System.Threading.Thread.CurrentThread.CurrentCulture;
            try
            {
                // Lese XML Datei
                String path = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
                string xmlfile = "PsiTherm.Boundaries.xml";

                //Get the relevant Culture to use the proper language Pack
                String culture = System.Windows.Forms.Application.CurrentCulture.Name;
                // For a culture such as en-US the file is expected at
                // exe-dir/en-US/PsiTherm.Boundaries.xml; for de-DE it is read directly beside the
                // executable.
                if (culture != "de-DE") //Default in Code already is "de-DE"
                {
                    path = System.IO.Path.Combine(path, culture);
                }
 
            
                path = System.IO.Path.Combine(path, xmlfile);
            

                // The message does not stop the method: Load then throws on the missing file, the
                // outer catch logs it, and only the four constructor entries remain while Fxlist
                // stays empty.
                if (!System.IO.File.Exists(path))
                {
                    DialogResult res = MessageBox.Show(ResourceHelper.GetString("Message.File.Missing") + path + ".\n" + ResourceHelper.GetString("Use.Default.4108"));
                }

                //Override the CurRent Cultre during XML Loading to make Xml us always "." as Decimal Separator
                System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE", false);

                XmlDocument doc = new XmlDocument();
                // With no resolver, external DTDs and entities referenced by the file are not
                // fetched.
                doc.XmlResolver = null;
                doc.Load(path);

                // finde root element
                XmlNode root = doc.SelectSingleNode("/V3dGF/PsiTherm");
                // Both lists stay null unless a matching region node is found below.
                XmlNodeList regionList = null;
                XmlNodeList boundaryFxList = null;  // only used by PsiTHerm4

                //Suche das richtige Datensatz  -->
                XmlNode regionsRoot = root.SelectSingleNode("regions");
                // The regions element's current attribute names a child of the PsiTherm root. For
                // example, current="NOR" selects /V3dGF/PsiTherm/NOR, and that node's bc and fx
                // children are used.
                if (regionsRoot != null)
                {
                    // Once a regions element exists, its current attribute is required; without it
                    // regionAttr is null and the outer catch ends the load.
                    XmlNode regionAttr = regionsRoot.Attributes.GetNamedItem("current");
                    XmlNode regionRoot = root.SelectSingleNode(regionAttr.Value);
                    if (regionRoot != null)
                    {
                        this.region = regionAttr.Value;
                        regionList = regionRoot.SelectNodes("bc");
                        boundaryFxList = regionRoot.SelectNodes("fx");
                    }
                } 
                    
                
                // Without a usable region, bc records are read directly under the root.
                if (regionList == null)  // Falls der Baum immernoch nicht da ist 
                {
                    regionList = root.SelectNodes("bc");
                }

                if ( boundaryFxList == null)
                {
                    boundaryFxList = root.SelectNodes("");
                }
                
                // Lese die Boundary-Types entsprechend der bestehenden Struktur
                foreach (XmlNode rnow in regionList)
                {
                    // Each record has its own try, so one malformed bc node is logged and skipped
                    // while the rest still load.
                    try
                    {
                        XmlNode attr_number = rnow.Attributes.GetNamedItem("number");
                        XmlNode attr_name = rnow.Attributes.GetNamedItem("name");
                        XmlNode attr_name2 = rnow.Attributes.GetNamedItem("name2");

                        // simKoFactors and its psiTemp, psiRs, fTemp and fRs attributes are
                        // required; a missing one causes a null dereference that skips the record.
                        // The color attribute is optional.
                        XmlNode nodeSimKoTemp = rnow.SelectSingleNode("simKoFactors");
                        XmlNode attr_psiTemp = nodeSimKoTemp.Attributes.GetNamedItem("psiTemp");
                        XmlNode attr_psiRs = nodeSimKoTemp.Attributes.GetNamedItem("psiRs");
                        XmlNode attr_fTemp = nodeSimKoTemp.Attributes.GetNamedItem("fTemp");
                        XmlNode attr_fRs = nodeSimKoTemp.Attributes.GetNamedItem("fRs");
                        XmlNode attr_color = nodeSimKoTemp.Attributes.GetNamedItem("color");

                        BoundaryType type = BoundaryType.free;
                        Color c = Color.Black;
                        // The number attribute selects both the type and a default color: 1 gives
                        // inside and red, 2 gives outside and blue, 3 gives earth and brown. Any
                        // other value throws, so that record is skipped.
                        switch (attr_number.Value.ToUpper())
                        {
                            case "1":
                                type = BoundaryType.inside;
                                c = Color.Red;
                                break;
                            case "2":
                                type = BoundaryType.outside;
                                c = Color.Blue;
                                break;
                            case "3":
                                type = BoundaryType.earth;
                                c = Color.Brown;
                                break;
                            default:
                                throw (new System.Exception(attr_number.Value + "is not allowed as BoundaryType is. Only Numbers 1,2 and 3 are allowed."));
                        }

                        double psiTemp = Convert.ToDouble(attr_psiTemp.Value);
                        double psiRs = Convert.ToDouble(attr_psiRs.Value);
                        double fTemp = Convert.ToDouble(attr_fTemp.Value);
                        double fRs = Convert.ToDouble(attr_fRs.Value);
                       

                        // A color attribute overrides the color chosen from number; if
                        // Color.FromName throws, the number's color is kept.
                        if (attr_color != null) //Color is optional
                        {
                            try
                            {
                                Color opC = Color.FromName(attr_color.Value);
                                c = opC;
                            }
                            catch
                            {

                            }

                        }

                        // The name and name2 attributes are both required; a missing one fails
                        // here and the record is skipped.
                        Boundary4108Entry entry = new Boundary4108Entry(
                            type,
                            attr_name.Value,
                            attr_name2.Value,
                            psiTemp, psiRs, fTemp, fRs, c
                        );
                       
                        list.Add(entry);
                    }
                    catch (Exception e)
                    {
                        // Only the stack trace is logged, not the exception message.
                        Logging.Log(this, e.StackTrace, LoggingType.Error);
					}
                }

                // PsiTherm 4 outtakes: only executed if nodes are available in xml file
                foreach (XmlNode rnow in boundaryFxList)
                {
                    // An fx record needs shortName and name2 (stored as LongName) on the node
                    // itself, and fx and id on its simKoFactors child; a missing one skips the
                    // record.
                    try
                    {
                        XmlNode attr_shortNameNode = rnow.Attributes.GetNamedItem("shortName");
                        XmlNode attr_longNameNode = rnow.Attributes.GetNamedItem("name2");
                        XmlNode nodeSimBy = rnow.SelectSingleNode("simKoFactors");

                        XmlNode attr_fxNode = nodeSimBy.Attributes.GetNamedItem("fx");
                        XmlNode attr_idNode = nodeSimBy.Attributes.GetNamedItem("id");

                        BoundaryFxEntry tmpBoundaryFxEntry = new BoundaryFxEntry();
                        tmpBoundaryFxEntry.ShortName = Convert.ToString(attr_shortNameNode.Value);
                        tmpBoundaryFxEntry.LongName  = Convert.ToString(attr_longNameNode.Value);
                        tmpBoundaryFxEntry.Id        = Convert.ToInt32(attr_idNode.Value);
                        tmpBoundaryFxEntry.Fx        = Convert.ToDouble(attr_fxNode.Value);

                        // The first record with a given Id wins. For example, a second fx node
                        // with id 3 shows a message and is not added.
                        if (this.Fxlist.Find(x => x.Id == tmpBoundaryFxEntry.Id) != null) // prüfe, ob id bereits exisitert falls ja warne den Anwender, übernehme Eintrag aber nicht in die Lsite
                        {
                            DialogResult res = MessageBox.Show("Boundary ID:" + tmpBoundaryFxEntry.Id.ToString() +" defined twice - second entry is ignored", xmlfile, MessageBoxButtons.OK);
                        }
                        else
                        {
                            Fxlist.Add(tmpBoundaryFxEntry);
                        }

                    }
                    catch (Exception e)
                    {
                        Logging.Log(this, e.StackTrace, LoggingType.Error);
                    }
                }

                // check integrity of FxList: If one of these tow entries does not exist. outputs are wrong - so we add a default entry
                //0-> default & -1-> From Outside. Both entries are only valid within the scope of BoundarieMatrix group.  
                // by add the default entry here. the Base element is always existent, even if PSITherm4 is not used.
				if (Fxlist.Find(x => x.Id == 0) == null) // if not exists, add defualt Entry
                {
                    // The default entry with Id 0 and Fx 1.0 is inserted at the front, so it gets
                    // ComboIndex 0.
                    DialogResult res = MessageBox.Show("Default BoundaryFxEntry not defined - we add a default entry", xmlfile, MessageBoxButtons.OK);
                    BoundaryFxEntry tmpBoundaryFxEntry= new BoundaryFxEntry();
					tmpBoundaryFxEntry.ShortName = "__DEF__";
					tmpBoundaryFxEntry.LongName  = "Default for PsiVal:= 1";
					tmpBoundaryFxEntry.Id        = 0;
					tmpBoundaryFxEntry.Fx        = 1.0;
                    Fxlist.Insert(0, tmpBoundaryFxEntry); // insert default at first

                }

                // The Id -1 entry, also with Fx 1.0, is appended after all file entries.
                if (Fxlist.Find(x => x.Id == -1) == null) // if not exists, add defualt Entry
                {
                    DialogResult res = MessageBox.Show("BoundaryFxEntry is not defined - we add an entry", xmlfile, MessageBoxButtons.OK);
                    BoundaryFxEntry tmpBoundaryFxEntry = new BoundaryFxEntry();
                    tmpBoundaryFxEntry.ShortName = "";
                    tmpBoundaryFxEntry.LongName = "ResultsFromOutside PsiVal := 1";
                    tmpBoundaryFxEntry.Id = -1;
                    tmpBoundaryFxEntry.Fx = 1.0;
                    Fxlist.Add(tmpBoundaryFxEntry);
                }

                // ComboIndex follows the final list order. For example, file Ids 5 and 7 with
                // neither default defined give the order 0, 5, 7, -1 with ComboIndex 0 to 3.
                int index = 0;
                foreach(BoundaryFxEntry e in Fxlist)
                {
                    e.ComboIndex = index;
                    index++;
                }	

            }
            catch(Exception e )
            {
                // Reached for failures outside the per-record handlers, such as a missing file or
                // a missing root node; entries added before the failure stay in the lists.
                Logging.Log(this, e.StackTrace , LoggingType.Error);
            }
            finally 
            { 
                //Rerstore Culture Setting
               System.Threading.Thread.CurrentThread.CurrentCulture = oldCI;
            }
        }

        
        /// <summary>
        /// Add an entry to the PsiTable.
        /// </summary>
        public void Add(BoundaryType type, string name, double psiTemp, double psiRs,
            double fTemp, double fRs, Color color)
        {
            // Stores name as both name and name2.
            this.list.Add(new Boundary4108Entry(type, name, name, psiTemp, psiRs,
                fTemp, fRs, color));
        }
    }


    /// <summary>
    /// Serialized by key name: the strings in GetObjectData and in the protected constructor must
    /// match, and a new field needs an entry in both.
    /// </summary>
    [Serializable]
	public class BoundaryDrawProperties : ICloneable, System.Runtime.Serialization.ISerializable
	{
		/// <summary>
		/// By default a label shows only the boundary number.
		/// </summary>
		private bool withNumber = true;
		private bool withRs = false;
		private bool withTemperature = false;
        private bool withHeatflow = false;
		private bool withCustomizeLettering = false;

		private double textHeight = 0.05;
		private double symbolHeight = 0.075;

		// --- Construction ---
		public BoundaryDrawProperties()
		{
		}
		public BoundaryDrawProperties(BoundaryDrawProperties source)
		{
			this.CopyValuesLocalFrom(source);
		}
		/// <summary>
		/// Reads the six keys that every stored version contains; a missing one throws out of
		/// deserialization.
		/// </summary>
		protected BoundaryDrawProperties(SerializationInfo info, StreamingContext context)
		{
			this.withNumber = (bool)info.GetValue("WithNumber", typeof(bool));
			this.withRs = (bool)info.GetValue("WithRs", typeof(bool));
			this.withTemperature = (bool)info.GetValue("WithTemperature", typeof(bool));
            this.withHeatflow = (bool)info.GetValue("WithHeatflow", typeof(bool));
			this.textHeight = (double)info.GetValue("textHeight", typeof(double));
			this.symbolHeight = (double)info.GetValue("symbolHeight", typeof(double));
			//
			// withCustomizeLettering wasn't present in early versions. So serialization 
			// of old documents raises an exception.
			//
			try
			{
				// The key is read separately so that data stored without it still loads, keeping
				// the default false.
				this.withCustomizeLettering = (bool)info.GetValue("withCustomizeLettering", typeof(bool));
			}
			catch
			{
			}
		}

		// --- Properties ---

		public bool WithNumber
		{
			get { return this.withNumber; }
			set { this.withNumber = value; }
		}

		public bool WithRs
		{
			get { return this.withRs; }
			set { this.withRs = value; }
		}

		public bool WithHeatflow
		{
			get { return this.withHeatflow; }
			set { this.withHeatflow = value; }
		}

		public bool WithTemperature
		{
			get { return this.withTemperature; }
			set { this.withTemperature = value; }
		}

		public double TextHeight
		{
			get { return this.textHeight; }
			set { this.textHeight = value; }
		}

		public double SymbolHeight
		{
			get { return this.symbolHeight; }
			set { this.symbolHeight = value; }
		}

		public bool WithCustomizeLettering
		{
			get { return this.withCustomizeLettering; }
			set { this.withCustomizeLettering = value; }
		}

		// --- ISerializable methods ---
		public void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
		{
			info.AddValue("WithNumber", this.withNumber);
			info.AddValue("WithRs", this.withRs);
			info.AddValue("WithTemperature", this.withTemperature);
            info.AddValue("WithHeatflow", this.withHeatflow);
			info.AddValue("textHeight", this.textHeight);
			info.AddValue("symbolHeight", this.symbolHeight);
			info.AddValue("withCustomizeLettering", this.withCustomizeLettering);
		}

		// --- ICloneable methods ---

		public object Clone()
		{
			return new BoundaryDrawProperties(this);
		}

		// --- Other methods ---

		public void CopyValuesLocalFrom(BoundaryDrawProperties src)
		{
			this.withNumber = src.withNumber;
			this.withRs = src.withRs;
			this.withTemperature = src.withTemperature;
            this.withHeatflow = src.withHeatflow;
			this.textHeight = src.textHeight;
			this.symbolHeight = src.symbolHeight;
			this.withCustomizeLettering = src.withCustomizeLettering;
		}

		/// <summary>
		/// A null destination throws, copying onto itself does nothing, and a destination of
		/// another type throws; otherwise all seven fields are copied.
		/// </summary>
		public void CopyValuesTo(Object destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			if (destination == this)
			{
				return;
			}

			BoundaryDrawProperties dest = destination as BoundaryDrawProperties;
			if (dest == null)
			{
				throw new BaseArgumentException("Destination item is not of type BoundaryDrawProperties", "destination");
			}
			else
			{
				dest.CopyValuesLocalFrom(this);
			}
		}

		/// <summary>
		/// A number part appears only when withNumber is set and nr &gt; 0, and rnr is used only
		/// then. For example, nr=3 and rnr=2 give "BC-3/2", while nr=0 gives no number at all.
		/// </summary>
		public string CreateLettering(int nr, int rnr ,double t, double rs, double q)
		{
			string lettering = "";

			if (this.withNumber == true)
			{
				if (nr > 0)
				{
					lettering = "BC-" + nr.ToString();
					if (rnr > 0)
					{
						lettering = lettering + "/" + rnr.ToString();
					}
				}
			}

            lettering = this.addValuesToLettering(ref lettering, t,rs,q);

			return (lettering);
		}

		/// <summary>
		/// Uses nr exactly as given, with no prefix and no check for emptiness.
		/// </summary>
		public string CreateLettering(string nr, double t, double rs, double q)
		{
			string lettering = "";

			if (this.withNumber == true)
			{
				lettering = nr;
			}

			lettering = this.addValuesToLettering(ref lettering, t, rs, q);

			return (lettering);
		}

		/// <summary>
		/// Appends each selected value with a single space before it when text already exists, and
		/// both changes the caller's variable through ref and returns it. Temperature is rounded to
		/// 1 decimal but shown with 2, so the second decimal is always 0. For example, with number,
		/// temperature and Rs selected under a culture with '.' as decimal separator,
		/// CreateLettering(3, 0, 20.04, 0.134, 0) gives "BC-3 20.00 °C  0.13 m²K/W"; the width 5
		/// adds the extra space.
		/// </summary>
		private string addValuesToLettering(ref string toString, double t, double rs, double q)
		{
			if (this.withTemperature == true)
			{
				if (toString.Length > 0) toString = toString + " ";
				toString = toString + String.Format("{0,4:00.00} °C", Math.Round(t, 1));
			}
			if (this.WithRs == true)
			{
				if (toString.Length > 0) toString = toString + " ";
				toString = toString + String.Format("{0,5:0.00} m²K/W", Math.Round(rs, 2));
			}
			if (this.withHeatflow == true)
			{
				if (toString.Length > 0) toString = toString + " ";
				toString = toString + String.Format("{0,5:0.00} W/m", Math.Round(q, 2));
			}

			return (toString);
		}

		/// <summary>
		/// Reads six keys into the fields; withCustomizeLettering is not among them. A null
		/// category returns true with nothing changed, and any exception is logged and returns
		/// false.
		/// </summary>
		public bool ReadDefaults(CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;
				if (category != null)
				{
					category.ReadEntry("WithNumber", ref this.withNumber);
					category.ReadEntry("WithRs", ref this.withRs);
					category.ReadEntry("WithTemperature", ref this.withTemperature);
                    category.ReadEntry("WithHeatflow", ref this.withHeatflow);
					category.ReadEntry("TextHeight", ref this.textHeight);
					category.ReadEntry("SymbolHeight", ref this.symbolHeight);
				}
				return true;
			}
			catch (System.Exception eX)
			{
				Logging.Log(this, eX.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Writes the same six keys that ReadDefaults reads, leaving out withCustomizeLettering.
		/// </summary>
		public bool WriteDefaults(CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;
				if (category != null)
				{
					category.WriteEntry("WithNumber", this.withNumber);
					category.WriteEntry("WithRs", this.withRs);
					category.WriteEntry("WithTemperature", this.withTemperature);
					category.WriteEntry("WithHeatflow", this.withHeatflow);
					category.WriteEntry("TextHeight", this.textHeight);
					category.WriteEntry("SymbolHeight", this.symbolHeight);
				}
				return true;
			}
			catch (System.Exception eX)
			{
				Logging.Log(this, eX.StackTrace, LoggingType.Error);
				return false;
			}
		}
	}
}
