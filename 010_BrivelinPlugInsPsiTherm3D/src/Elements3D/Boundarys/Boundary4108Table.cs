/*
 * Keeps boundary-condition entries and groups in two lists, seeded by the constructor with four
 * built-in entries (ids 9001 to 9004) and four groups (9101 to 9104) that point at them.
 * LoadFromXML appends more entries and groups read from PsiVal.xml, taking them from a region
 * element when the settings node names one. Groups refer to entries by id through horiID, downID
 * and upID. FindEntry resolves such an id, mapping -1 to the adiabat entry 9004 and an unknown id
 * to the first list element.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Globalization;
using System.Threading;
using System.Xml;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;

using DortaRo.Elements;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
	/// <summary>
	/// A boundary condition entry.
	/// </summary>
	public class Boundary4108Entry
	{
		//---------------------------------------------------------------------
		// Variables
		//---------------------------------------------------------------------
		public int tableIndex = 0;

		public BoundaryType type = BoundaryType.free;
		public int id = -1;
		/// <summary>
		/// LoadFromXML fills psiTemp and psiRs from the TPsi and RPsi attributes, and fTemp and fRs
		/// from TAVG and RAVG; the built-in entries set all four to zero.
		/// </summary>
		public double psiTemp = 20.0;
		public double psiRs = 0.13;
		public double fTemp = 20.0;
		public double fRs = 0.25;
		public string name = "";
		public string name2 = "";
		public Color color = Color.Black;

		//---------------------------------------------------------------------
		// Construction/Destruction
		//---------------------------------------------------------------------
		public Boundary4108Entry () 
		{
		}

		/// <summary>
		/// tableIndex is not a parameter, so it stays 0 here.
		/// </summary>
		public Boundary4108Entry(BoundaryType type, int id, string name, 
			string name2, 
			double psiTemp, double psiRs, double fTemp, double fRs, 
			Color color) 
		{
			this.type = type;
			this.id = id;
			this.name = name;
			this.name2 = name2;
			this.psiTemp = psiTemp;
			this.psiRs = psiRs;
			this.fTemp = fTemp;
			this.fRs = fRs;
			this.color = color;
		}

		/// <summary>
		/// Every field is copied, tableIndex included, so the target becomes an independent value
		/// copy of src; Color is a struct and strings are immutable.
		/// </summary>
		public void CopyValuesFrom (Boundary4108Entry src)
		{
			type = src.type;
			id = src.id;
			name = src.name;
			name2 = src.name2;
			psiTemp = src.psiTemp;
			psiRs = src.psiRs;
			fTemp = src.fTemp;
			fRs = src.fRs;
			color = src.color;
			tableIndex = src.tableIndex;
		}

		public void CopyValuesTo (Boundary4108Entry tar)
		{
			tar.CopyValuesFrom(this);
		}

		/// <summary>
		/// Equality ignores name, name2 and tableIndex, and doubles match within 0.0001: fRs 0.25
		/// and 0.25005 compare equal, 0.25 and 0.2502 do not. Either argument being null throws.
		/// </summary>
		public static bool Compare (Boundary4108Entry a, Boundary4108Entry b)
		{
			if (a.type != b.type)
				return false;
			if (a.id != b.id)
				return false;
			if (Math.Abs (a.fRs - b.fRs) > 0.0001)
				return false;
			if (Math.Abs (a.fTemp - b.fTemp) > 0.0001)
				return false;
			if (Math.Abs (a.psiRs - b.psiRs) > 0.0001)
				return false;
			if (Math.Abs (a.psiTemp - b.psiTemp) > 0.0001)
				return false;
			if (a.color != b.color)
				return false;

			return true;
		}
	}
	//-------------------------------------------------------------
	public class Boundary4108Group
	{
		//---------------------------------------------------------------------
		// Variables
		//---------------------------------------------------------------------
		public int tableIndex = 0;

		public BoundaryType type = BoundaryType.free;
		public int id = -1;
		public string name = "";
		public string name2 = "";
		/// <summary>
		/// Each of these holds an entry id, not a list index; the built-in groups set all three to
		/// the same entry.
		/// </summary>
		public int horiID = -1;
		public int downID = -1;
		public int upID = -1;

		//---------------------------------------------------------------------
		// Construction/Destruction
		//---------------------------------------------------------------------
		public Boundary4108Group(BoundaryType type, int id, 
			string name, string name2,
			int horiID, int downID, int upID)
		{
			this.type = type;
			this.id = id;
			this.name = name;
			this.name2 = name2;
			this.horiID = horiID;
			this.downID = downID;
			this.upID = upID;
		}

		public void CopyValuesFrom (Boundary4108Group src)
		{
			type = src.type;
			id = src.id;
			name = src.name;
			name2 = src.name2;
			horiID = src.horiID;
			downID = src.downID;
			upID = src.upID;
			tableIndex = src.tableIndex;
		}

		public void CopyValuesTo (Boundary4108Group tar)
		{
			tar.CopyValuesFrom(this);
		}

	}
	//-------------------------------------------------------------
	public class Boundary4108Table3D
	{
		//---------------------------------------------------------------------
		// Variables
		//---------------------------------------------------------------------
		public List<Boundary4108Entry> list = new List<Boundary4108Entry> ();
		/// <summary>
		/// Not cleared by LoadFromXML, so the built-in groups stay at the front.
		/// </summary>
		public List<Boundary4108Group> groupList = new List<Boundary4108Group> ();

		/// <summary>
		/// Set only when the settings node names a region element that exists; otherwise it stays
		/// empty.
		/// </summary>
		public string region = "";

		//---------------------------------------------------------------------
		// Construction/Destruction
		//---------------------------------------------------------------------
		public Boundary4108Table3D ()
		{
			// The built-ins are added first, so list[0] is the free entry 9001 that FindEntry
			// falls back to.
			Add (9001, BoundaryType.free, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.free"),
				0, 0, 0, 0, 
				Color.Green);
			Add (9002, BoundaryType.outsideFree, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.outside"),
				0, 0, 0, 0, 
				Color.Green);
			Add (9003, BoundaryType.insideFree, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.inside"), 
				0, 0, 0, 0, 
				Color.Green);
			Add (9004, BoundaryType.adiabat, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.adiabat"), 
				0, 0, 0, 0, 
				Color.Black);

			// Each built-in group points horizontal, down and up at the same entry, e.g. 9104 at
			// 9004 three times.
			AddGroup(9101, BoundaryType.free, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.free"), 
				9001, 9001, 9001);
			AddGroup(9102, BoundaryType.outsideFree, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.outside"), 
				9002, 9002, 9002);
			AddGroup(9103, BoundaryType.insideFree, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.inside"), 
				9003, 9003, 9003);
			AddGroup(9104, BoundaryType.adiabat, 
				ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.adiabat"), 
				9004, 9004, 9004);
		}

		/// <summary>
		/// Appends to list and groupList without clearing them, so a second call adds every loaded
		/// entry and group again.
		/// </summary>
		public void LoadFromXML ()
		{
			// The thread culture is switched to en-US below for number parsing; the finally block
			// restores this saved value on every exit.
			System.Globalization.CultureInfo oldCI = System.Threading.Thread.CurrentThread.CurrentCulture;
			try 
			{
				string dir = Path.GetDirectoryName (System.Windows.Forms.Application.ExecutablePath);
				string fn = @"data\PsiVal.xml";
				// Any culture but de-DE adds a subfolder: for en-US the path becomes the
				// executable folder plus en-US\data\PsiVal.xml, for de-DE just data\PsiVal.xml.
				string cn = System.Windows.Forms.Application.CurrentCulture.Name;
				if (cn != "de-DE")
					dir = Path.Combine (dir, cn);
				dir = Path.Combine (dir, fn);
				// A missing file only shows a message; Load then throws, the outer catch logs it
				// and nothing is added.
				if (File.Exists (dir) == false)
				{
					MessageBox.Show (ResourceHelper.GetString ("PsiTherm3D.MessageBox.psiValFileNotFound") + dir + "\n" + ResourceHelper.GetString ("PsiTherm3D.MessageBox.checkInstallation"));
				}
				//-----------------------
				System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo ("en-US", false);
				XmlDocument xmlDoc = new XmlDocument ();
				// With no resolver, external DTDs and entities referenced by the file are not
				// fetched.
				xmlDoc.XmlResolver = null;
				xmlDoc.Load (dir);
				XmlNode rootNode = xmlDoc.SelectSingleNode ("psiVal");
				//---------------------
				XmlNodeList bcList = null;
				XmlNodeList grupList = null;

				// The EntryRegion attribute names another child of the root. If that attribute is
				// absent, bFileN is null and the outer catch ends the whole load.
				XmlNode selNode = rootNode.SelectSingleNode ("PsiTherm3D.Settings3D");
				if (selNode != null)
				{
					XmlNode bFileN = selNode.Attributes.GetNamedItem ("EntryRegion");
					XmlNode bFileNode = rootNode.SelectSingleNode (bFileN.Value);
					if (bFileNode != null)
					{
						region = bFileN.Value;
						bcList = bFileNode.SelectNodes ("entry");
						grupList = bFileNode.SelectNodes ("group");
					}
				}
				// Without a usable region element, entries and groups are read directly under the
				// root.
				if (bcList == null)
					bcList = rootNode.SelectNodes ("entry");
				if (grupList == null)
					grupList = rootNode.SelectNodes ("group");

				//-----------------------------
				foreach(XmlNode node in bcList)
				{
					// A per-node try means one malformed entry is logged and skipped while the
					// others still load.
					try
					{
						XmlNode typeNode = node.Attributes.GetNamedItem ("type");
						XmlNode name1Node = node.Attributes.GetNamedItem ("name1");
						XmlNode name2Node = node.Attributes.GetNamedItem ("name2");
						XmlNode idNode = node.Attributes.GetNamedItem ("ID");

						XmlNode dataNode = node.SelectSingleNode ("data");

						XmlNode TsiNode = dataNode.Attributes.GetNamedItem ("TPsi");
						XmlNode RsiNode = dataNode.Attributes.GetNamedItem ("RPsi");
						XmlNode TfNode = dataNode.Attributes.GetNamedItem ("TAVG");
						XmlNode RfNode = dataNode.Attributes.GetNamedItem ("RAVG");
						XmlNode colorNode = dataNode.Attributes.GetNamedItem ("color");

						BoundaryType eType = BoundaryType.free;
						Color col = Color.Black;
						// Matching is case-insensitive through ToUpper. Only INSIDE, OUTSIDE and
						// EARTH are accepted, each with a default colour of red, blue or brown;
						// any other type throws and the node is skipped.
						switch (typeNode.Value.ToUpper ())
						{
							case "INSIDE":
							{
								eType = BoundaryType.inside;
							}
							col = Color.Red;
							break;
							case "OUTSIDE":
							{
								eType = BoundaryType.outside;
							}
							col = Color.Blue;
							break;
							case "EARTH":
							{
								eType = BoundaryType.earth;
							}
							col = Color.Brown;
							break;
							default:
								throw new System.Exception (typeNode.Value+" unknown EBC type.");
						}
						int id = Convert.ToInt32 (idNode.Value);
						double psiTemp = Convert.ToDouble (TsiNode.Value);
						double psiRs = Convert.ToDouble (RsiNode.Value);
						double fTemp = Convert.ToDouble (TfNode.Value);
						double fRs = Convert.ToDouble (RfNode.Value);
						
						// An optional color attribute replaces the type's default colour by name.
						if (colorNode != null)
						{
							try
							{
								Color cCol = Color.FromName (colorNode.Value);
								col = cCol;
							}
							catch
							{
							}
						}

						// A missing name1, name2, ID or data attribute fails earlier with a null
						// reference and skips the node.
						Boundary4108Entry entry = new Boundary4108Entry (eType, id, name1Node.Value, name2Node.Value, psiTemp, psiRs, fTemp, fRs, col);
						list.Add (entry);
					}
					catch (System.Exception ex)
					{
						Logging.Log(this, ex.StackTrace, LoggingType.Error);
					}
				}
				//-------------
				if (grupList != null)
				{
					// Groups are parsed like entries, but HorTypeID, BottomTypeID and TopTypeID
					// become horiID, downID and upID. No check is made that these ids exist in
					// list.
					foreach (XmlNode node in grupList)
					{
						try 
						{
							XmlNode typeNode = node.Attributes.GetNamedItem ("type");
							XmlNode name1Node = node.Attributes.GetNamedItem ("name1");
							XmlNode name2Node = node.Attributes.GetNamedItem ("name2");
							XmlNode idNode = node.Attributes.GetNamedItem ("ID");

							XmlNode dataNode = node.SelectSingleNode ("data");

							XmlNode hoTypNode = dataNode.Attributes.GetNamedItem ("HorTypeID");
							XmlNode unTypNode = dataNode.Attributes.GetNamedItem ("BottomTypeID");
							XmlNode uTypNode = dataNode.Attributes.GetNamedItem ("TopTypeID");
							BoundaryType eType = BoundaryType.free;
							Color col = Color.Black;
							switch (typeNode.Value.ToUpper ())
							{
								case "INSIDE":
								{
									eType = BoundaryType.inside;
								}
								col = Color.Red;
								break;
								case "OUTSIDE":
								{
									eType = BoundaryType.outside;
								}
								col = Color.Blue;
								break;
								case "EARTH":
								{
									eType = BoundaryType.earth;
								}
								col = Color.Brown;
								break;
								default:
									throw new System.Exception (typeNode.Value+" unknown EBC type.");
							}
							int id = Convert.ToInt32 (idNode.Value);
							int horiID = Convert.ToInt32 (hoTypNode.Value);
							int downID = Convert.ToInt32 (unTypNode.Value);
							int upID = Convert.ToInt32 (uTypNode.Value);

							Boundary4108Group entry = new Boundary4108Group (eType, id, name1Node.Value, name2Node.Value, horiID, downID, upID);
							groupList.Add (entry);
						}
						catch (System.Exception ex)
						{
							Logging.Log(this, ex.StackTrace, LoggingType.Error);
						}
					}
				}
				return;
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
			finally
			{
				// Runs after the early return as well as after the outer catch, so the caller's
				// culture is always restored.
				System.Threading.Thread.CurrentThread.CurrentCulture = oldCI;
			}
		}

		/// <summary>
		/// The single name fills both name and name2, and tableIndex stays 0.
		/// </summary>
		public void Add (int id, BoundaryType type, string name, 
			double psiTemp, double psiRs, double fTemp, double fRs, 
			Color color) 
		{
			list.Add (new Boundary4108Entry (type, id, name, name, psiTemp, psiRs, fTemp, fRs, color)); 
		}

		//---------------------------------------------------------------------
		public void AddGroup (int id, BoundaryType type, string name, int idHori, int idDown, int idUp__)
		{
			// As with Add, name is stored as both name and name2.
			groupList.Add (new Boundary4108Group(type, id, name, name, idHori, idDown, idUp__));
		}

		//---------------------------------------------------------------------
		public Boundary4108Entry FindEntry(int id)
		{
			try
			{
				// An unset id (-1) resolves to the adiabat entry 9004.
				if (id == -1)
					id = 9004;	// wird undefiniert gesetzt - Also adiabat

				foreach (Boundary4108Entry entry in list)
				{
					if (entry.id == id)
					{
						return entry;
					}
				}
				// An unknown id, e.g. 1234, returns list[0], normally the free entry 9001. An
				// empty list makes this index throw, and the catch then returns a new free entry
				// that is not stored in the list.
				return list [0];
			}
			catch
			{
				// Fallback for undefined Bnds
				return new Boundary4108Entry (BoundaryType.free, 9001, 
					ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.free"), 
					ResourceHelper.GetString ("PsiTherm3D.BoundaryBrsDefaultType.free"),
					0.0, 0, 0.0, 0.0, 
					Color.Green);			
			}
		}
	}
}
