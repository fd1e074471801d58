namespace Brivelin.CyNcStruct
{
using System;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
	/// <summary>
	/// 
	/// Basic parameter, variable.
	/// 
	/// </summary>
	[Serializable]
	public class NcParaValue : ISerializable
	{
		private double mdVal = 0;	
		private string mcVal = null;
				
		public NcParaValue ()
		{
			mdVal = 0;
			mcVal = null;
		}

		public NcParaValue(double d,string s)
		{
			mdVal = d;
			// An empty string is stored as null so that ComputeValues treats the value as a plain
			// number with no expression.
			mcVal = ((s!=null) && (s!="")) ? s : null;
		}

		// Implement Interface ISerializable
		protected NcParaValue(SerializationInfo info, StreamingContext context) 
		{
			mcVal = (string)info.GetValue("mcVal",typeof(string));
			mdVal = (double)info.GetValue("mdVal", typeof(double));
		}
		public virtual void GetObjectData(SerializationInfo info,
			StreamingContext context) 
		{
			info.AddValue("mcVal",mcVal);
			info.AddValue("mdVal",mdVal);
		}
		
		// Public Interfaces
		public NcParaValue Clone()
		{
			NcParaValue pOut = new NcParaValue();
			pOut.mdVal = mdVal;
			pOut.cVal = mcVal;
			return pOut;
		}

		public double dVal
		{
			get { return mdVal; }
			set { mdVal=value; }
		}

		public string cVal
		{
			// Never returns null; callers see an empty string when there is no expression.
			get { return (mcVal==null) ? "" : mcVal; }
			set { mcVal = value; }
		}



		// Internal Stuff 
		private NcPara ParseNcNodeParameter(ref String sCodeStr,ref String sStr,NcBaseObj baseObj,NcParaCollection parentParaList)
		{
			try
			{
				// Only names longer than three characters beginning with GET, in any case, are
				// looked up on the parent node; for any other name null is returned.
				if (sCodeStr.Length>3)
				{
					if ((sCodeStr[0]=='G' || sCodeStr[0]=='g') && (sCodeStr[1]=='E' || sCodeStr[1]=='e')
						&& (sCodeStr[2]=='T' || sCodeStr[2]=='t'))//Codestr beginnt mit GET
					{
						NcBaseNode pCurrNode = baseObj as NcBaseNode;
						if (pCurrNode==null)
						{ return null; }

						// Regel: bei an Giebel Laengenanpassungen auf den Giebelstruktur ,die am Dachschicht haengt (z.B.Eck1Gig3) zugreifen
						bool bIsInnerNode=true;
						NcBaseNode pParentNode = pCurrNode.ParentBaseObj as NcBaseNode;
						// Regel1: Knoten Typ 20002 ueberspringen (Eck.., I..)
						if (pParentNode!=null)
						{
							// A look-through-gable parent is skipped so the lookup reaches the
							// node above it, and the mounting position is then worked out as not
							// inner.
							if (pParentNode.Typ==(int)eNodeTyp.eLookThroughGable)
							{
								pParentNode = pParentNode.ParentBaseObj as NcBaseNode;
								bIsInnerNode=false;
							}
						}

						if (pParentNode!=null) 
						{
							NcPara pPara = null;
							
							// die beiden nachfolgenden Parameter sind durch das Querbeten vertauscht, darum separat abfangen
							sCodeStr = sCodeStr.Remove(0,3);
							// For left and right mounting, width and height sit swapped in the
							// parent's parameter slots: BreiteAussen reads slot 2 and HoeheAussen
							// reads slot 1, while the other positions use 1 and 2.
							switch (pCurrNode.GetRefPageTyp(bIsInnerNode))
							{
								case eRefPageTyp.eLeft:
								case eRefPageTyp.eRight:
									if (String.Compare(sCodeStr, "BreiteAussen", true) == 0)
									{
										pPara = pParentNode.Parameter[2];
									}
									else if (String.Compare(sCodeStr, "HoeheAussen", true) == 0)
									{
										pPara = pParentNode.Parameter[1];
									}
									break;
								case eRefPageTyp.eCenter:
								case eRefPageTyp.eBottom:
								case eRefPageTyp.eTop:
									if (String.Compare(sCodeStr, "BreiteAussen", true) == 0)
									{
										pPara = pParentNode.Parameter[1];
									}
									else if (String.Compare(sCodeStr, "HoeheAussen", true) == 0)
									{
										pPara = pParentNode.Parameter[2];
									}
									break;
								default:
									pPara = pParentNode.Parameter.Find(sCodeStr); 
									break;
							}
							if (pPara!=null)
							{
// Jetzt wird alles weggeschnitten, was sich aus Gruenden der Kompatibilitaet in den .cyc-Files
// befindet, bevor mit dem String weitergearbeitet wird

								// Regel: Remove an opening bracket and all within to
								// the closing bracket from the (C)yBasic-Expression 
								int iStringSize = sStr.Length;
								// A leading "(...)" group is cut from the rest of the expression,
								// e.g. "(x)*2" becomes "*2", and if nothing follows the group the
								// rest becomes empty.
								if (iStringSize>0)
								{
									if (sStr[0]=='(')
									{
										int iEndBracket= sStr.IndexOf(')');
										if (iEndBracket>0)
										{
											if((iEndBracket+1)>=iStringSize)
											{
												sStr="";// von '=' steht nichts mehr uebrig, also noch wegschneiden
											}
											else
											{
												// remove opening bracket and contents in our Expression
												sStr = sStr.Remove(0,iEndBracket+1);// entfernt '(' .. ')'
											}
										}
									}
								}

								return pPara;
							}
							// When the GET name is not found, the caller's name is turned into
							// "par_<name>" and searched for in the ordinary scopes.
							sCodeStr="par_"+sCodeStr;
						}
					}	
				}
				return null;
			}
			catch { return null;}
		}

		/// <summary>
		/// Each "&amp;name" is replaced by the numeric value of the referenced parameter and the
		/// result is then calculated. For example, "&amp;B*2" with B=3 becomes "3*2", which gives
		/// 6.
		/// </summary>
		internal void ComputeValues(NcBaseObj baseObj,NcParaCollection parentParaList) 
		{
			try
			{
				if (mcVal==null)
				{ return; }

				string cStr = mcVal.Trim();
				int pos = cStr.IndexOf('&'); 
				if(pos>=0) 
				{
					char[] charArray = { ',','+','-','*','/','(',')','!','=' };
				
					// The limit of 500 stops a reference chain that keeps bringing back '&' from
					// looping forever.
					for (int fail=0;pos >=0 && fail<500;fail++)
					{
						string cStr_temp = cStr;
						cStr_temp = cStr_temp.Remove(0,pos+1);
						string sDummy = cStr.Substring(0,pos);
						int posIndexOf = cStr_temp.IndexOfAny(charArray);
						string cName="";
						// Ermittlung der laengsten Variable
						if (posIndexOf > 0)
						{
							cName = cStr_temp.Substring(0,posIndexOf);
							cStr_temp = cStr_temp.Remove(0,posIndexOf);
						}
						else
						{
							cName = cStr_temp;
							cStr_temp = "";
						}
						cName = cName.Trim();
						
						NcPara pPara = ParseNcNodeParameter(ref cName,ref cStr_temp, baseObj, parentParaList);
						// Lookup order: the GET parent node, then the parent list, then the root
						// of the host tree or, if there is none, the root of this tree.
						if (pPara == null)
						{
							pPara = parentParaList.Find(cName);
							if (pPara == null && baseObj != null)
							{
								NcBaseTree pTree = baseObj.GetParentTree();
								if (pTree!=null)
								{
									if (pTree.mHostNcObj != null)
									{
										pPara = pTree.mHostNcObj.Root.Parameter.Find(cName);
									}
									else
									{
										pPara = pTree.Root.Parameter.Find(cName);
									}
								}
								else					
								{
									pPara = null;
								}
							}
						}
						// One unresolved name leaves mdVal unchanged instead of calculating a
						// partial expression.
						if (pPara == null)
						{ return; }

						// ToString uses the current culture, so the decimal separator must be one
						// that TextCalculator accepts.
						string cVal = pPara.mVal.dVal.ToString();
						cStr = sDummy + cVal + cStr_temp;//"BreiteLinks.Wert" ist ersetzt durch dessen Wert
						pos = cStr.IndexOf('&'); 
					}
				}// else nothing to parse

				TextCalculatorResult result = new TextCalculatorResult();
				double v = TextCalculator.Calculate(cStr,out result);
				// mdVal is only overwritten on a successful calculation.
				if (result == TextCalculatorResult.Ok)
				{
					mdVal = v;
				}
			}
			catch {}
		}
	}
}
