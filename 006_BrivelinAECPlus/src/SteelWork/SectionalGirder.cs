/*
 * Builds 2D cross-section outlines for steel girder sections, either from entries in an XML
 * section table or, in one builder, from fixed numbers. The public static methods work through one
 * private instance. They look up an entry by series and size, then dispatch on the series name to
 * a shape builder. Each builder reads dimensions from the entry, scales them by 0.001, centres the
 * shape on the origin and emits its points in order. rungCount sets how many segments approximate
 * each rounded corner, and 0 gives sharp corners. Builders return one polygon, or an outer and an
 * inner one for hollow shapes; on failure they log the stack trace and return null.
 */
namespace Brivelin.AECPlus.SteelWork
{
	using System;
	using System.Xml;
	using System.Globalization;
	using Brivelin.CyMath;

	using Brivelin.CyCore.Collections;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.PrilaZo;
	using Brivelin.CyMath.Collections;
	using Brivelin.AECPlus.Elements.Beams;
	using CyUtil = Brivelin.PrilaZo;

	/// <summary>
	/// Holds no per-call state beyond the number format. The builders are instance methods, reached
	/// from the static entry points through the shared Instance.
	/// </summary>
	public class SectionalGirder 
	{
		/// <summary>
		/// Parsing always treats "." as the decimal separator, so "12.5" reads as 12.5 whatever the
		/// thread culture. A value written with "," fails to parse, and the readers below fall back
		/// to their defaults.
		/// </summary>
		private NumberFormatInfo numberFormat;
		public SectionalGirder()
		{
			this.numberFormat = new NumberFormatInfo();
			this.numberFormat.NumberDecimalSeparator = ".";
		}
		
		/// <summary>
		/// One XmlManager shared by every call. It supplies the entry lookup in
		/// Get_Schema_NAME_NODE and the document that GetStructuralSteelSectionTable and the
		/// name-listing methods query.
		/// </summary>
		static private XmlManager xm = new XmlManager();
		/// <summary>
		/// The single object through which every static entry point reaches the private instance
		/// builders.
		/// </summary>
		static private SectionalGirder Instance = new SectionalGirder();

		/// <summary>
		/// Filled lazily on the first call to GetSteelGirderTypeList and then reused.
		/// </summary>
		static private TypeList steelGirderTypeList = null;

		/// <summary>
		/// Returns a fixed-size I-shaped outline of 12 points that reads nothing from XML. It is
		/// 0.1 wide (2·AA) and 0.2 tall (2·B), with flanges 0.005 thick (AA2) and a web 0.01 thick
		/// (2·B2). The trace starts at the top-left corner (-0.05, 0.1).
		/// </summary>
		private Poly2 SGSeries2_1(
			)
		{
			double AA = 0.05;
			double B = 0.1;	
			double AA2 = 0.005;
			double B2 = 0.005;

			Poly2 polyL1 =new Poly2();

			polyL1.Points.Add( new Vector2(-AA,		B) );
			int Point0 =		polyL1.Points.Add( new Vector2(AA,		B) );
			int Point1 =		polyL1.Points.Add( new Vector2(AA,		B-AA2) );
			polyL1.Points.Add( new Vector2(B2,		B-AA2) );
			int Point2 =		polyL1.Points.Add( new Vector2(B2,		-B+AA2) );
			int Point3 =		polyL1.Points.Add( new Vector2(AA,		-B+AA2) );
			int Point4 =		polyL1.Points.Add( new Vector2(AA,		-B) );
			int Point5 =		polyL1.Points.Add( new Vector2(-AA,	-B) );
			int Point6 =		polyL1.Points.Add( new Vector2(-AA,	-B+AA2) );
			int Point7 =		polyL1.Points.Add( new Vector2(-B2,	-B+AA2) );
			int Point8 =		polyL1.Points.Add( new Vector2(-B2,	B-AA2) );
			int Point9 =		polyL1.Points.Add( new Vector2(-AA,	B-AA2) );

			return polyL1;
		}

		/// <summary>
		/// Returns 0 both when the named att child is absent and when reading fails, so callers
		/// cannot tell a missing dimension from a zero one.
		/// </summary>
		public double GetDouble(XmlNode node, string attName)
		{
			try
			{
				// Selects the first child element "att" whose name attribute equals attName.
				XmlNode att = node.SelectSingleNode( "att[@name=\'"+attName+"\']" );

				if( att != null )
				{
					return Convert.ToDouble( att.Value, numberFormat );
				}
				else
				{
					return 0;
				}

			}catch{
				return 0;
			}
		}

		/// <summary>
		/// Splits one attribute into several numbers, for example "100x6" with separator 'x' gives
		/// {100, 6}. Returns null if the attribute is missing or any part fails to parse. Callers
		/// index the result without a null check, so a null ends up as an exception caught inside
		/// the calling builder.
		/// </summary>
		private double[] GetMultipleDefinitionDouble( XmlNode node, char separator, string attName )
		{
			try
			{
				XmlNode att = node.SelectSingleNode( "att[@name=\'"+attName+"\']" );

				if( att != null )
				{
					// Split keeps empty parts, so "100xx6" yields an empty middle part. That part
					// fails to parse, and the whole call returns null.
					string[] s = att.Value.Split(separator);
					double[] ret = new double[s.Length];
					for( int i=0; i<s.Length; i++ )
					{
						ret[i] = Convert.ToDouble(s[i], numberFormat);
					}
					return ret;
				}else{
					return null;
				}

			}catch{
				return null;
			}
		}

		/// <summary>
		/// Builds one outline that, with rungs, replaces each inner corner with circular arcs of
		/// radius R1ei or t2, sampled over angle ranges set by angle.
		/// </summary>
		private Poly2List L型形鋼2_1(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				// Every dimension read is multiplied by rate, so a stored 200 becomes 0.2.
				double rate=0.001;
				double B= GetDouble( node, "v_Œ”â¶") * rate;
				double H= GetDouble( node, "v_Œâ®Ì‰¡") * rate;
				double t1= GetDouble( node, "v¯ãî¢å") * rate;
				double Ryaku= GetDouble( node, "rKÆú¢¼²è") * rate;
				double Rue= GetDouble( node, "â¶¼²è") * rate;
				// R1ei copies Ryaku before Ryaku is halved below, so it holds the full value.
				// Moving the halving above this line would change every R1ei arc radius.
				double R1ei= Ryaku;
				double t2 = GetDouble( node, "â¶ê‚³o") * rate;

				// cx is computed before H is halved, so it uses the full height. For example, H
				// 0.2 and t1 0.01 give cx 0.095.
				double cx = 0.5 * ( H - t1 );
				B*=0.5;
				H*=0.5;
				Ryaku*=0.5;

				double QexLeftUp = B - 0.5 * Ryaku - R1ei - t2;
				double QeyLeftUp = H - 2.0 * t2 - 0.5*t1 - R1ei;

				// angle uses the halved B, H and Ryaku. The arc sweep below stops at π/2 minus
				// this angle.
				double angle = Util.Atan2( QeyLeftUp, QexLeftUp );

				double ORx = 0.5 * Ryaku + R1ei;
				double ORy = -0.5 * t1;

				double xLeftUp = B-t2;
				double yLeftUp = -H+t2;

				Vector2 pORyLeftUp = new Vector2( -ORx, ORy);
				Vector2 pORyRightUp = new Vector2(  ORx, ORy);
				Vector2 pORyRightDown = new Vector2(  ORx, -ORy);
				Vector2 pORyLeftDown = new Vector2( -ORx, -ORy);
				Vector2 pRy3LeftDown = new Vector2( -xLeftUp, yLeftUp);
				Vector2 pRy3RightDown = new Vector2(  xLeftUp, yLeftUp);
				Vector2 pRy3RightUp = new Vector2(  xLeftUp, -yLeftUp);
				Vector2 pRy3LeftUp = new Vector2( -xLeftUp, -yLeftUp);

				Vector2List vecRyLeftUpList =new Vector2List();
				Vector2List vecRe1RightUpList =new Vector2List();

				// theta runs from 0 to π/2 − angle in rungCount equal steps, which gives
				// rungCount+1 samples in each list. Example: rungCount 2 and angle 0.5 give a step
				// of about 0.535, with samples at 0, 0.535 and 1.071.
				if( rungCount > 0 )
				{
					double delta= Math.PI * 0.5;
					delta -= angle;
					delta /= rungCount;

					double theta = 0;
					for( int i=0; i<=rungCount; i++)
					{
						double csns = Util.Cos( theta );
						double sns = Util.Sin( theta );
						int p10 =				vecRyLeftUpList.Add(new Vector2( R1ei *csns, R1ei*sns ));
						int p20 =				vecRe1RightUpList.Add(new Vector2( t2 * csns, t2 * sns ));

						theta += delta;
					}
				}

				// Eight arcs of rungCount+1 points plus four corner points give 8·rungCount+12
				// points, for example 28 for rungCount 2. The backward loops walk a sample list
				// from last to first, so each arc starts where the previous one ended.
				if( rungCount > 0 )
				{

					int Point0 =				poly.Points.Add(new Vector2(-B, -H));
					int Point1 =				poly.Points.Add( new Vector2( B, -H ));
					foreach( Vector2 p in vecRe1RightUpList )
					{
						int p0 =				poly.Points.Add(new Vector2( pRy3RightDown.x+p.x, pRy3RightDown.y+p.y ));
					}
					for( int i=rungCount; i >= 0 ; --i )
					{
						int p4 =				poly.Points.Add(new Vector2( pORyRightUp.x - vecRyLeftUpList[i].x, pORyRightUp.y - vecRyLeftUpList[i].y  ));
					}
					foreach( Vector2 p in vecRyLeftUpList )
					{
						int p3 =				poly.Points.Add(new Vector2( pORyRightDown.x-p.x, pORyRightDown.y+p.y  ));
					}
					for( int i=rungCount; i >= 0 ; --i )
					{
						int Point8 =			poly.Points.Add(new Vector2( pRy3RightUp.x + vecRe1RightUpList[i].x, pRy3RightUp.y - vecRe1RightUpList[i].y ));
					}
	
					int p7 =				poly.Points.Add(new Vector2( B,		H ));
					int p9 =				poly.Points.Add(new Vector2( -B,	H ));
	
					foreach( Vector2 p in vecRe1RightUpList )
					{
						int p555 =			poly.Points.Add(new Vector2( pRy3LeftUp.x-p.x, pRy3LeftUp.y-p.y ));
					}
					for( int i=rungCount; i >= 0 ; --i )
					{
						int p18 =				poly.Points.Add(new Vector2( pORyLeftDown.x+vecRyLeftUpList[i].x, pORyLeftDown.y+vecRyLeftUpList[i].y ));
					}
					foreach( Vector2 p in vecRyLeftUpList )
					{
						int p13 =				poly.Points.Add(new Vector2( pORyLeftUp.x + p.x, pORyLeftUp.y - p.y  ));
					}
					foreach( Vector2 p in vecRe1RightUpList )
					{
						int p17 =				poly.Points.Add(new Vector2( pRy3LeftDown.x - p.y, pRy3LeftDown.y + p.x  ));
					}
				}
				else
				{
					int Point0 =				poly.Points.Add( new Vector2(-B, -H) );
					int Point1 =				poly.Points.Add( new Vector2( B, -H) );
					int p2 =					poly.Points.Add( new Vector2( B, -H+t2) );
					int p3 =					poly.Points.Add( new Vector2( Ryaku,  -H+cx-R1ei ) );
					int p4 =					poly.Points.Add( new Vector2( Ryaku,  H-cx+R1ei ) );
					int p5 =					poly.Points.Add( new Vector2( B,  H-t2 ) );
					int p7 =					poly.Points.Add( new Vector2( B,  H ) );
					int p9 =					poly.Points.Add( new Vector2( -B,  H ) );
					int p10 =					poly.Points.Add( new Vector2( -B, H-t2 ) );
					int p12 =					poly.Points.Add( new Vector2( -Ryaku,  H-cx+R1ei ) );
					int p14 =					poly.Points.Add( new Vector2( -Ryaku,  -H+cx-R1ei ) );
					int p15 =					poly.Points.Add( new Vector2( -B,  -H+t2 ) );
				}

				ret.Add(poly);


   				return ret;

			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Builds an outline symmetric in both axes: flanges 2·B wide and tf thick, a web 2·tw
		/// thick, and four fillets of radius R centred at (±(tw+R), ±(H−tf−R)).
		/// </summary>
		private Poly2List HSection(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				double B= GetDouble( node, "v_Œ”â¶") * 0.001;
				double H= GetDouble( node, "v_Œâ®Ì‰¡") * 0.001;
				double tw= GetDouble( node, "rKÆú¢¼²è") * 0.001;
				double tf= GetDouble( node, "â¶¼²è") * 0.001;
				double R= GetDouble( node, "v¯ãî¢å") * 0.001;
				// Halving puts the origin at the centre. After it, ±tw are the two web faces.
				B*=0.5;
				H*=0.5;
				tw*=0.5;

				Vector2 rightLow = new Vector2( tw+R, -H+tf+R );
				Vector2 rightHigh = new Vector2( tw+R, H-tf-R );
				Vector2 leftHigh = new Vector2( -tw-R, H-tf-R );
				Vector2 leftLow = new Vector2( -tw-R, -H+tf+R );
				Vector2List vecRList = new Vector2List();

				// vecRList holds only interior arc points, i = 1 … rungCount−1. The tangent
				// endpoints are added explicitly in the loop below, so rungCount 1 gives a
				// straight chamfer between them. rungCount 4 gives points at 22.5°, 45° and 67.5°.
				if( rungCount > 0 )
				{
					double delt = Math.PI * 0.5 / rungCount;
					for(int i=1; i<rungCount; ++i)
					{
						vecRList.Add(new Vector2( R*Util.Cos( delt*i ), R*Util.Sin( delt*i ) ));
					}
				}

				poly.Points.Add(new Vector2( -B, -H ));
				poly.Points.Add(new Vector2( B, -H ));
				poly.Points.Add(new Vector2( B, -H+tf ));
				// With fillets the outline has 4·rungCount+12 points, for example 16 for rungCount
				// 1. Without fillets it has 12.
				if( rungCount > 0 )
				{
					poly.Points.Add(new Vector2( tw+R, -H+tf ));
					foreach( Vector2 p in vecRList )
					{
						// Subtracting (p.y, p.x) from rightLow walks from the flange-side tangent
						// (tw+R, −H+tf) toward the web-side tangent (tw, −H+tf+R) as i grows. The
						// left-side loops mirror this in x.
						poly.Points.Add(new Vector2( rightLow.x - p.y, rightLow.y - p.x ));
					}
					poly.Points.Add(new Vector2( tw, -H+tf+R ));
					poly.Points.Add(new Vector2( tw, H-tf-R ));
					foreach( Vector2 p in vecRList )
					{
						poly.Points.Add(new Vector2( rightHigh.x - p.x, rightHigh.y + p.y ));
					}
					poly.Points.Add(new Vector2( tw+R, H-tf ));
				}
				else
				{
					poly.Points.Add(new Vector2( tw, -H+tf ));
					poly.Points.Add(new Vector2( tw, H-tf ));
				}
				poly.Points.Add(new Vector2( B, H-tf ));
				poly.Points.Add(new Vector2( B, H ));
				poly.Points.Add(new Vector2( -B, H ));
				poly.Points.Add(new Vector2( -B, H-tf ));
				if( rungCount > 0 )
				{
					poly.Points.Add(new Vector2( -tw-R, H-tf ));
					foreach( Vector2 p in vecRList )
					{
						poly.Points.Add(new Vector2( leftHigh.x + p.y, leftHigh.y + p.x ));
					}
					poly.Points.Add(new Vector2( -tw, H-tf-R ));
					poly.Points.Add(new Vector2( -tw, -H+tf+R ));
					foreach( Vector2 p in vecRList )
					{
						poly.Points.Add(new Vector2( leftLow.x + p.x, leftLow.y - p.y ));
					}
					poly.Points.Add(new Vector2( -tw-R, -H+tf ));
				}
				else
				{
					poly.Points.Add(new Vector2( -tw, H-tf ));
					poly.Points.Add(new Vector2( -tw, -H+tf ));
				}
				poly.Points.Add(new Vector2( -B, -H+tf ));
				ret.Add(poly);
				return ret;
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Builds a T outline: a web 2·tw wide rising from −H to the underside of a top flange 2·B
		/// wide and tf thick. Two fillets of radius R sit at the web–flange junction. It uses the
		/// same interior-sample scheme as HSection, giving 2·rungCount+8 points with fillets and 8
		/// without.
		/// </summary>
		private Poly2List SolidT(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				double B= GetDouble( node, "v_Œ”â¶") * 0.001;
				double H= GetDouble( node, "v_Œâ®Ì‰¡") * 0.001;
				double tw= GetDouble( node, "rKÆú¢¼²è") * 0.001;
				double tf= GetDouble( node, "â¶¼²è") * 0.001;
				double R= GetDouble( node, "v¯ãî¢å") * 0.001;
				B*=0.5;
				H*=0.5;
				tw*=0.5;

				Vector2 r1 = new Vector2( tw+R, H-tf-R );
				Vector2 u1 = new Vector2( -tw-R, H-tf-R );
				Vector2List vecRList = new Vector2List();

				if( rungCount > 0 )
				{
					double delt = Math.PI * 0.5 / rungCount;
					for(int i=1; i<rungCount; ++i)
					{
						vecRList.Add(new Vector2( R*Util.Cos( delt*i ), R*Util.Sin( delt*i ) ));
					}
				}

				poly.Points.Add(new Vector2( -tw, -H ));
				poly.Points.Add(new Vector2( tw, -H ));
				if( rungCount > 0 )
				{
					poly.Points.Add(new Vector2( tw, H-tf-R ));
					foreach( Vector2 p in vecRList )
					{
						poly.Points.Add(new Vector2( r1.x - p.x, r1.y + p.y ));
					}
					poly.Points.Add(new Vector2( tw+R, H-tf ));
				}
				else
				{
					poly.Points.Add(new Vector2( tw, H-tf ));
				}
				poly.Points.Add(new Vector2( B, H-tf ));
				poly.Points.Add(new Vector2( B, H ));
				poly.Points.Add(new Vector2( -B, H ));
				poly.Points.Add(new Vector2( -B, H-tf ));
				if( rungCount > 0 )
				{
					poly.Points.Add(new Vector2( -tw-R, H-tf ));
					foreach( Vector2 p in vecRList )
					{
						poly.Points.Add(new Vector2( u1.x + p.y, u1.y + p.x ));
					}
					poly.Points.Add(new Vector2( -tw, H-tf-R ));
				}
				else
				{
					poly.Points.Add(new Vector2( -tw, H-tf ));
				}
				ret.Add(poly);
				return ret;
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Builds one outline that is mirror-symmetric about the x axis: each lower point (x, y)
		/// has a partner (x, −y) in the upper half.
		/// </summary>
		private Poly2List Z型形鋼2_1(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				double rate=0.001;
				double B= GetDouble( node, "v_Œ”â¶") * rate;
				double H= GetDouble( node, "v_Œâ®Ì‰¡") * rate;
				double t1= GetDouble( node, "v¯ãî¢å") * rate;
				double Ryaku= GetDouble( node, "rKÆú¢¼²è") * rate;
				double Rue= GetDouble( node, "â¶¼²è") * rate;
				double R1ei = Rue;
				double R1= GetDouble( node, "â¶ê‚³o") * rate;
				// The slope of the sloped faces is atan(0.08), unless the unhalved B exceeds
				// 300·rate by the small tolerance. A stored 300 gives 0.3, which stays below
				// 0.30000001 and keeps 0.08. A stored 301 switches to atan(0.05) and also changes
				// cxB to (B−Ryaku)/2.
				double angle = Util.Atan(0.08);
				double cxB = 0.5 * B;
				if( B >= 300.00001 * rate )
				{
					angle = Util.Atan(0.05);
					cxB = (B - Ryaku) / 2.0;
				}
				B*=0.5;
				H*=0.5;

				// The web fillet centre is (webX, ±webY) with radius R1ei. The tip fillet centre
				// is (tipX, ±tipY) with radius R1, and tipY is moved along the slope tan(angle)
				// from flangeX.
				double webX = -B + Ryaku + R1ei;
				double webY = -0.5 * t1;
				double flangeX = B - cxB;
				double flangeY = -H + Rue;
				double tipX = B - R1 * Util.Cos(angle);
				double tipY = flangeY - R1 - (tipX - flangeX) * Util.Tan(angle);

				Vector2 vecR1Table = new Vector2( webX, webY );
				Vector2 vecR1Wall = new Vector2( webX, -webY );
				Vector2 vecRyTable = new Vector2( tipX, tipY );
				Vector2 vecRyWall = new Vector2( tipX, -tipY );

				// Arc samples run from theta = angle up to π/2 in rungCount steps, rungCount+1 per
				// list. The outline then has 4·rungCount+8 points.
				if( rungCount > 0 )
				{
					Vector2List vecR1TableList = new Vector2List();
					Vector2List vecRyTableList = new Vector2List();
					double delt = Math.PI * 0.5;
					delt -= angle;
					delt/=rungCount;
					double theta = angle;
					for(int i=0; i<=rungCount; ++i)
					{
    					double csns = Util.Cos( theta );
    					double sns = Util.Sin( theta );

						vecR1TableList.Add(new Vector2( R1ei*csns, R1ei*sns ));
						int p1 =			vecRyTableList.Add(new Vector2( R1*csns, R1*sns ));
						theta += delt;
					}

					int Point0 =		poly.Points.Add(new Vector2( -B,-H ));
					int Point1 =		poly.Points.Add(new Vector2( B,-H));

					foreach( Vector2 p in vecRyTableList )
					{
						int p2 =				poly.Points.Add(new Vector2( vecRyTable.x + p.x, vecRyTable.y + p.y ));
					}
					for( int i=rungCount; i >= 0 ; --i )
					{
						int p3 =				poly.Points.Add(new Vector2( vecR1Table.x - vecR1TableList[i].x, vecR1Table.y - vecR1TableList[i].y ));
					}
					foreach( Vector2 p in vecR1TableList )
					{
						int p4 =				poly.Points.Add(new Vector2( vecR1Wall.x - p.x, vecR1Wall.y + p.y ));
					}
					for( int i=rungCount; i >= 0 ; --i )
					{
						int p5 =				poly.Points.Add(new Vector2( vecRyWall.x + vecRyTableList[i].x, vecRyWall.y - vecRyTableList[i].y ));
					}

					int Point6 =		poly.Points.Add(new Vector2( B, H));
					int Point7 =		poly.Points.Add(new Vector2( -B, H));
				}
				else
				{
					double Ryaku1 = B;
					double RouryoArmB = flangeY - cxB*Util.Tan(angle);
					double Rue1 = -B+Ryaku;
					double Ry2a = flangeY + (B-Ryaku)*Util.Tan(angle);
					int Point0 =		poly.Points.Add(new Vector2( -B,-H ));
					int Point1 =		poly.Points.Add(new Vector2( B,-H));
					int Point2 =		poly.Points.Add(new Vector2( Ryaku1, RouryoArmB));
					int Point3 =		poly.Points.Add(new Vector2( Rue1, Ry2a ));
					int Point4 =		poly.Points.Add(new Vector2( Rue1, -Ry2a ));
					int Point5 =		poly.Points.Add(new Vector2( Ryaku1, -RouryoArmB ));
					int Point6 =		poly.Points.Add(new Vector2( B, H));
					int Point7 =		poly.Points.Add(new Vector2( -B, H));
				}
				ret.Add(poly);
				return ret;

			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Builds a Line2 through p1 and p2 and another through p3 and p4, then returns true when
		/// IntersectLine reports a nonzero result. ss starts as a new Vector2 handed to
		/// IntersectLine, and callers read it as the intersection point.
		/// </summary>
		static public bool IntersectionV4( Vector2 p1, Vector2 p2, Vector2 p3, Vector2 p4, out Vector2 ss )
		{
			ss = new Vector2();
			Line2 line = new Line2(p1, p2);
			Line2 line1 = new Line2(p3, p4);
			return line.IntersectLine(line1, ss) != 0;
		}

		/// <summary>
		/// Builds an outline symmetric about the y axis from the intersections of construction
		/// lines. If any intersection fails, it returns null without logging.
		/// </summary>
		private Poly2List H型形鋼2_1(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				double rate=0.001;
				double B= GetDouble( node, "v_Œ”â¶") * rate;
				double H= GetDouble( node, "v_Œâ®Ì‰¡") * rate;
				double t1= GetDouble( node, "v¯ãî¢å") * rate;
				double Ryaku= GetDouble( node, "rKÆú¢¼²è") * rate;
				// Rue keeps the unhalved Ryaku. t1 and t3 are read from the same attribute.
				double Rue= Ryaku;
				double R1= GetDouble( node, "â¶¼²è") * rate;
				double t2= GetDouble( node, "â¶ê‚³o") * rate;
				double t3= GetDouble( node, "v¯ãî¢å") * rate;
				int extraRung = 0;
				B*=0.5;
				H*=0.5;


				// The line through pR1 and pYoko2 rises 100 for every 2 across. The line through
				// pTate1 and pTate2 rises 2 for every 100 across, the same 0.02 slope used for
				// angle below. center is where these two lines meet, p2 is where the second meets
				// x = B, and qORy is where the first meets y = −H.
				Vector2 pR1 = new Vector2( Ryaku*0.5,  0 );
				Vector2 pYoko2 = new Vector2( Ryaku * 0.5+2, 100 );
				Vector2 pTate2 = new Vector2( B/2, H-Rue );
				Vector2 pTate1 = new Vector2( pTate2.x-100, pTate2.y-2 );
				Vector2 center;
				if( !IntersectionV4( pR1, pYoko2, pTate2, pTate1, out center ) )
				{
    				return null;
				}

				Vector2 u1 = new Vector2( B, H );
				Vector2 u2 = new Vector2( u1.x, -H );
				Vector2 p2;
				if( !IntersectionV4( pTate1, pTate2, u1, u2, out p2) )
				{
					return null;
				}

				Vector2 r1 = new Vector2( 0, -H );
				Vector2 r2 = new Vector2( B, r1.y );
				Vector2 qORy;
				if( !IntersectionV4( pR1, pYoko2, r2, r1, out qORy) )
				{
					return null;
				}

				if( rungCount > 0 )
				{
					// rd is the (100, 2) direction of the second construction line. It is scaled
					// by each tangent length computed below.
					Vector2 rd = new Vector2(100, 2);
					double  d = rd.Normalize();

					double angle = Util.Atan(0.02);
					double deltRadian = Math.PI * 0.5;
					// deltRadianRy is (π/2 − 2·angle)/2. Each Re2ei, a radius times
					// Tan(deltRadianRy), is a length along rd used to move a construction corner
					// (center, p2, qORy) onto the arc that replaces it. It is computed for R1, t2
					// and t3 in turn.
					double deltRadianRy = deltRadian - 2.0*angle;
					deltRadianRy/=2.0;

					double Re2ei =  R1 * Util.Tan(deltRadianRy);
					Vector2 vecRe2ei = rd*Re2ei;
					Vector2 pRe2ei = new Vector2( center.x - vecRe2ei.y, center.y-vecRe2ei.x);
					double Re2ei_sin = Re2ei * Util.Sin( angle );
					double Re2ei_cos = Re2ei * Util.Cos( angle );
					Vector2 pRe2ei1 = new Vector2( -pRe2ei.x-Re2ei_cos, pRe2ei.y-Re2ei_sin );
					Vector2 pRe2ei2 = new Vector2( pRe2ei.x+Re2ei_cos, pRe2ei.y-Re2ei_sin );

					Re2ei = t2 * Util.Tan(deltRadianRy );
					vecRe2ei = rd*Re2ei;
					Re2ei_sin = Re2ei * Util.Sin( angle );
					Re2ei_cos = Re2ei * Util.Cos( angle );
					Vector2 p1Re3Tate = new Vector2( p2.x - vecRe2ei.x, p2.y - vecRe2ei.y);
					Vector2 pRe3 = new Vector2( -p1Re3Tate.x+Re2ei_sin, p1Re3Tate.y+Re2ei_cos);
					Vector2 p2Re3 = new Vector2(  p1Re3Tate.x-Re2ei_sin, p1Re3Tate.y+Re2ei_cos);


					Re2ei = t3 * Util.Tan(deltRadianRy );
					vecRe2ei = rd*Re2ei;
					Re2ei_sin = Re2ei * Util.Sin( angle );
					Re2ei_cos = Re2ei * Util.Cos( angle );

					Vector2 pRe5 = new Vector2( qORy.x + vecRe2ei.y, qORy.y + vecRe2ei.x  );
					Vector2 Ry1 = new Vector2( -pRe5.x+Re2ei_cos, pRe5.y+Re2ei_sin);
					Vector2 Ry2 = new Vector2(  pRe5.x-Re2ei_cos, pRe5.y+Re2ei_sin);

					// The t2 and t3 arcs step by (π/2 − angle)/rungCount. The R1 arc steps by (π/2
					// − 2·angle)/rungCount starting at angle. Example: angle ≈ 0.02 and rungCount
					// 2 give steps of about 0.775 and 0.765.
					deltRadian -= angle;
					double deltRadianRy1 = deltRadian-angle;
					deltRadian/=rungCount;
					deltRadianRy1/=rungCount;
    				Vector2List vecRe3List =new Vector2List();
    				Vector2List vecRy1List =new Vector2List();
    				Vector2List vecRe2eiList =new Vector2List();
    				extraRung=0;

					double Re3_cos;
					double Re3_sin;
					// extraRung is reused as the counter, giving rungCount+1 samples per list.
					for(; extraRung <= rungCount ; extraRung++)
					{
    					Re3_cos = Util.Cos( deltRadian * extraRung );
    					Re3_sin = Util.Sin( deltRadian * extraRung );

						vecRe3List.Add(new Vector2(t3 * Re3_cos, t3* Re3_sin));
						int p22 =						vecRe2eiList.Add(new Vector2(t2 * Re3_cos, t2* Re3_sin));
						int p71 =						vecRy1List.Add(new Vector2(R1 * Util.Cos( deltRadianRy1 * extraRung + angle ), R1 * Util.Sin( deltRadianRy1 * extraRung + angle )));
					}

					// The outline has 6·rungCount+8 points. Each backward loop stops at 1, and the
					// line after it adds index 0; together they walk every sample from last to
					// first.
					foreach( Vector2 p in vecRe3List )
					{
						int p0 =						poly.Points.Add(new Vector2( Ry2.x + p.y, Ry2.y - p.x  ));
					}

					foreach( Vector2 p in vecRy1List )
					{
						int p3 =						poly.Points.Add(new Vector2( pRe2ei2.x - p.x, pRe2ei2.y + p.y  ));
					}
					for( extraRung = rungCount; extraRung != 0 ; --extraRung)
					{
						int p4 =						poly.Points.Add(new Vector2( p2Re3.x + vecRe2eiList[extraRung].x, p2Re3.y - vecRe2eiList[extraRung].y ));
					}
					int p5 =						poly.Points.Add(new Vector2( p2Re3.x + vecRe2eiList[0].x, p2Re3.y - vecRe2eiList[0].y ));
					int p7 =						poly.Points.Add(new Vector2( B, H  ));
					int p9 =						poly.Points.Add(new Vector2( -B, H  ));

					foreach( Vector2 p in vecRe2eiList )
					{
						int p10 =						poly.Points.Add(new Vector2( pRe3.x - p.x, pRe3.y - p.y ));
					}

    				
					foreach( Vector2 p in vecRy1List )
					{
						int p9999 =						poly.Points.Add(new Vector2( pRe2ei1.x + p.y, pRe2ei1.y + p.x ));
					}
					for( extraRung = rungCount; extraRung != 0 ; --extraRung)
					{
						int p14 =						poly.Points.Add(new Vector2( Ry1.x - vecRe3List[extraRung].y, Ry1.y - vecRe3List[extraRung].x));
					}
					int p15 =						poly.Points.Add(new Vector2( Ry1.x - vecRe3List[0].y, Ry1.y - vecRe3List[0].x ));
				}else{
					int p100 =						poly.Points.Add(new Vector2( qORy.x, -H));

					int p0 =						poly.Points.Add(new Vector2( center.x, center.y  ));
					int p1 =						poly.Points.Add(new Vector2( p2.x, p2.y));
					int p4 =						poly.Points.Add( new Vector2( B, H ) );
					int p3 =						poly.Points.Add( new Vector2( -B, H ) );
					int p6 =						poly.Points.Add( new Vector2( -p2.x, p2.y  ));
					int p7 =						poly.Points.Add( new Vector2( -center.x, center.y  ));
					int p14 =						poly.Points.Add( new Vector2( -qORy.x, qORy.y  ));
				}
				ret.Add(poly);

				return ret;

			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}


		/// <summary>
		/// Builds one outline with half-turn symmetry about the origin. The fillet centres come in
		/// negated pairs (u1 = −r1, u2 = −r2), so the upper run of points repeats the lower run
		/// turned half a turn.
		/// </summary>
		private Poly2List U型形鋼2_1(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				double rate=0.001;
				double B= GetDouble( node, "v_Œ”â¶") * rate;
				double H= GetDouble( node, "v_Œâ®Ì‰¡") * rate;
				double t1= GetDouble( node, "v¯ãî¢å") * rate;
				double Ryaku= GetDouble( node, "rKÆú¢¼²è") * rate;
				double Rue= GetDouble( node, "â¶¼²è") * rate;
				double R1ei= Rue;
				double R1= GetDouble( node, "â¶ê‚³o") * rate;

				// cxA is computed from the unhalved H. B is never halved, so the flanges run from
				// −Ryaku to −Ryaku+B and from Ryaku−B to Ryaku.
				double cxA = H - t1;
				double cxB = B - R1;
				double cxC = Rue - R1;
				H*=0.5;
				Ryaku*=0.5;

				if( rungCount > 0 )
				{
					Vector2 r1 = new Vector2( -Ryaku+cxB, -H+cxC);
					Vector2 u1 = new Vector2(  Ryaku-cxB,  H-cxC);
					Vector2 r2 = new Vector2(  Ryaku+R1ei, -H+cxA);
					Vector2 u2 = new Vector2( -Ryaku-R1ei,  H-cxA);

					double deltRadian = Math.PI * 0.5;
					deltRadian/=(double)rungCount;

					Vector2List vecR3List =new Vector2List();
					Vector2List vecRe1List =new Vector2List();

					// Only interior arc samples are stored, as in HSection. With rungs the outline
					// has 4·rungCount+8 points, and without them 8, each being the negative of
					// another.
					for(int i=1; i<rungCount ; ++i)
					{
						double csns = Util.Cos( deltRadian * i );
						double sns = Util.Sin( deltRadian * i );

						int p0 =				vecR3List.Add(new Vector2( R1ei*csns, R1ei*sns ));
						int p3 =				vecRe1List.Add(new Vector2( R1*csns, R1*sns ));
					}
					int Point0 =		poly.Points.Add(new Vector2( -Ryaku, -H ));
					int p1 =		poly.Points.Add(new Vector2( -Ryaku+B, -H ));
					int p2 =		poly.Points.Add(new Vector2( -Ryaku+B, -H+cxC ));
					foreach( Vector2 p in vecRe1List )
					{
						int p3 =				poly.Points.Add(new Vector2( r1.x+p.x, r1.y+p.y ));
					}
					int p5 =		poly.Points.Add(new Vector2( -Ryaku+B-R1, -H+Rue ));
					int p6 =		poly.Points.Add(new Vector2( Ryaku+R1ei, -H+Rue ));
					foreach( Vector2 p in vecR3List )
					{
						int p7 =				poly.Points.Add(new Vector2( r2.x-p.y, r2.y-p.x ));
					}
					int p9 =		poly.Points.Add(new Vector2( Ryaku, -H+cxA ));
					int p10 =		poly.Points.Add(new Vector2( Ryaku, H ));
					int p11 =		poly.Points.Add(new Vector2( Ryaku-B, H ));
					int p12 =		poly.Points.Add(new Vector2( Ryaku-B, H-cxC ));

					foreach( Vector2 p in vecRe1List )
					{	
						int p13 =				poly.Points.Add(new Vector2( u1.x-p.x, u1.y-p.y ));
					}
					int p15 =		poly.Points.Add(new Vector2( Ryaku-B+R1, H-Rue ));
					int p16 =		poly.Points.Add(new Vector2( -Ryaku-R1ei, H-Rue ));

					foreach( Vector2 p in vecR3List )
					{
						int p17 =				poly.Points.Add(new Vector2( u2.x+p.y, u2.y+p.x ));
					}
					int p19 =		poly.Points.Add(new Vector2( -Ryaku, H-Rue-R1ei ));
				}else{
					int p =			poly.Points.Add(new Vector2( -Ryaku, -H ));
					int p0 =		poly.Points.Add(new Vector2( -Ryaku+B, -H ));
					int p1 =		poly.Points.Add(new Vector2( -Ryaku+B, -H+Rue ));
					int p4 =		poly.Points.Add(new Vector2( Ryaku, -H+Rue ));
					int p5 =		poly.Points.Add(new Vector2( Ryaku, H ));
					int p6 =		poly.Points.Add(new Vector2( Ryaku-B, H ));
					int p7 =		poly.Points.Add(new Vector2( Ryaku-B, H-Rue ));
					int p10 =		poly.Points.Add(new Vector2( -Ryaku, H-Rue ));
				}

				ret.Add(poly);

				return ret;

			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Builds an L-shaped outline with legs along the bottom and the left side.
		/// </summary>
		private Poly2List W型形鋼(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2List ret=new Poly2List();

				double H = 0;
				double B = 0;
				double t1 = 0;
				double t2 = 0;
				double tyousei = 0;
				// Two parts such as "75x6" give equal legs of 0.075 with thickness 0.006, and
				// tyousei is half of t1. Three or more parts give H, B and t2 from the first
				// three. One part causes an index exception, and a null list a null-reference
				// exception; both are caught, logged, and end in null.
				double[] paramList = GetMultipleDefinitionDouble(node, 'x', "xptÆæ®" );
				if( paramList.Length == 2 )
				{
					B= H = paramList[0]*0.001;
					t2 = paramList[1]*0.001;
					t1= GetDouble( node, "â¶¼²è") * 0.001;
					tyousei = 0.5 * t1;
				}else{
					H=paramList[0]*0.001;
					B=paramList[1]*0.001;
					t2=paramList[2]*0.001;
					t1= GetDouble( node, "â¶¼²è") * 0.001;
					tyousei = GetDouble( node, "â¶ê‚³o") * 0.001;
				}

				// L = t2 − tyousei, so the tip arc of radius tyousei centred at −H+L ends on the
				// inner face −H+t2. For example, t2 0.006 and t1 0.008 give tyousei 0.004 and L
				// 0.002. offsetD centres the inner-corner fillet of radius t1 where it touches
				// both inner faces.
				double L = t2 - tyousei;
				double offsetD = t2+t1;

				B*=0.5;
				H*=0.5;

				if( rungCount > 0 )
				{
					double delt = Math.PI * 0.5;
					delt/=rungCount;

					Vector2 arm = new Vector2( B-tyousei, -H+L );
					Vector2 arm2 = new Vector2( -B+L, H-tyousei );
					Vector2 offsetVec = new Vector2( -B+offsetD, -H+offsetD );
					Vector2List vecOffsetList = new Vector2List();
					Vector2List vecOffsetDTList = new Vector2List();

					// Only interior samples are stored. With rungs the outline has 3·rungCount+6
					// points.
					for(int i=1; i<rungCount; ++i)
					{
						double csns = Util.Cos( delt*i );
						double sns = Util.Sin( delt*i );

						int p0 = vecOffsetList.Add(new Vector2( t1 *csns, t1*sns ));
						int p1 = vecOffsetDTList.Add(new Vector2( tyousei *csns, tyousei*sns ));
					}
		
					int Point0 =		poly.Points.Add(new Vector2( -B,-H ));
					int Point1 =		poly.Points.Add(new Vector2( B,-H) );
					int Point2 =		poly.Points.Add(new Vector2( B, -H+L ) );

					foreach( Vector2 p in vecOffsetDTList )
					{
						int p3 =				poly.Points.Add(new Vector2( arm.x + p.x, arm.y + p.y ));
					}
					int Point4 =		poly.Points.Add(new Vector2( B-tyousei,	-H+t2));
					int Point5 =		poly.Points.Add(new Vector2( -B+offsetD,		-H+t2 ) );

					foreach( Vector2 p in vecOffsetList )
					{
						int p6 =				poly.Points.Add(new Vector2( offsetVec.x - p.y, offsetVec.y - p.x ));
					}

					int Point7 =		poly.Points.Add(new Vector2( -B+t2, -H+offsetD ) );
					int Point8 =		poly.Points.Add(new Vector2( -B+t2, H-tyousei ) );

					foreach( Vector2 p in vecOffsetDTList )
					{
						int p11 =				poly.Points.Add(new Vector2( arm2.x + p.x, arm2.y + p.y ));
					}

					int Point14 =		poly.Points.Add(new Vector2( -B+L, H ) );
					int Point15 =		poly.Points.Add(new Vector2( -B, H ) );
				}else
				{ 
					int Point0 =		poly.Points.Add(new Vector2( -B,-H ));
					int Point1 =		poly.Points.Add(new Vector2( B,-H) );
					int Point2 =		poly.Points.Add(new Vector2( B, -H+t2 ) );
					int Point3 =		poly.Points.Add(new Vector2( -B+t2, -H+t2 ) );
					int Point4 =		poly.Points.Add(new Vector2( -B+t2, H ) );
					int Point5 =		poly.Points.Add(new Vector2( -B, H ) );
				}
				ret.Add(poly);
				return ret;
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Returns two regular polygons, outer then inner. Their vertices share the same angles,
		/// starting at angle 0.
		/// </summary>
		private Poly2List 円Y(XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2 poly2 =new Poly2();
				Poly2List ret=new Poly2List();


				// Only the first two parts, D and T, are used. A single part causes an exception
				// that is caught and logged, and null is returned.
				double[] paramList = GetMultipleDefinitionDouble(node, 'x', "xptÆæ®" );
				double D = paramList[0]*0.001;
				double T = paramList[1]*0.001;
				// The inner diameter here is D - 2T. Example: D 0.1 and T 0.004 give an inner
				// radius of 0.046.
				double L = D-2.0*T;

				// rungCount 0 gives a triangle, 1 a square and 8 a 32-gon. A negative rungCount
				// also gives 3 sides.
				int edge = rungCount *4;
				if( edge < 3 )
				{
					edge = 3;
				}

				double delt = 2.0 * Math.PI/edge;

				double most = 0;
				double rout = D*0.5;
				double rin = L*0.5;

				double cos;
				double sin;

				for( int i=0; i<edge; ++i)
				{
					cos = Util.Cos(most);
					sin = Util.Sin(most);
					poly.Points.Add(new Vector2( rout*cos, rout*sin ));
					poly2.Points.Add(new Vector2( rin*cos, rin*sin ));
					most+=delt;
				}

				ret.Add(poly);
				int count = ret.Add(poly2);
   				return ret;

			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Returns a hollow rectangular tube as an outer and an inner polygon, outer first. A is
		/// the extent along y and B the extent along x.
		/// </summary>
		private Poly2List StreightFrames(string schemaName, XmlNode node, int rungCount)
		{
			try
			{
				Poly2 poly =new Poly2();
				Poly2 poly2 =new Poly2();
				Poly2List ret=new Poly2List();

				double A = 0;
				double B = 0;
				double t = 0;
				double tEi = 0;
				double R = 0;


				double[] paramList = GetMultipleDefinitionDouble(node, 'x', "xptÆæ®" );

				// "100x6" gives a square of 0.1 with t 0.006. Three parts give A, B and t in that
				// order.
				if( paramList.Length == 2 )
				{
					A=B=paramList[0]*0.001;
					t=paramList[1]*0.001;
				}else
				{
					A=paramList[0]*0.001;
					B=paramList[1]*0.001;
					t=paramList[2]*0.001;
				}

				// The outer radius tEi and inner radius R are chosen by thickness. The 0.000001
				// tolerance sends t of exactly 0.006 or 0.010 into the lower tier. Example: t
				// 0.008 gives R 0.012 and tEi 0.02. In all three thickness tiers tEi − R equals t,
				// so the straight sides of the two polygons stay t apart.
				if( schemaName[0] == 'w')
				{
					R = t;
					tEi = 1.5*t;
				}else if( t <= 0.006+0.000001)
				{
					R = t;
					tEi = 2.0*t;
				}else if( t <= 0.010+0.000001)
				{
					R = 1.5*t;
					tEi = 2.5*t;
				}else
				{
					R = 2.0*t;
					tEi = 3.0*t;
				}

				A*=0.5;
				B*=0.5;

				// Each polygon gets four quarter arcs of rungCount+1 samples each, both tangent
				// points included, for 4·(rungCount+1) points. Both polygons share the centres
				// (±(B−tEi), ±(A−tEi)).
				if( rungCount > 0 )
				{
					double delt = Math.PI * 0.5;
					delt/=rungCount;

					Vector2 vecDireR = new Vector2( B-tEi, -A+tEi );
					Vector2 vecPosR = new Vector2( B-tEi, A-tEi );
					Vector2 vecMinusR = new Vector2( -B+tEi, A-tEi );
					Vector2 vecDireMinusR = new Vector2( -B+tEi, -A+tEi );
					Vector2List vecOuterList = new Vector2List();
					Vector2List vecInnerList = new Vector2List();

					for(int i=0; i<=rungCount; ++i)
					{
						double csns = Util.Cos( delt*i );
						double sns = Util.Sin( delt*i );

						int p0 = vecOuterList.Add(new Vector2( tEi *csns, tEi*sns ));
						int p1 = vecInnerList.Add(new Vector2( R *csns, R*sns ));
					}
					foreach( Vector2 p in vecOuterList )
					{
						// The first arc runs around the bottom-right centre, from (B−tEi, −A) at i
						// = 0 to (B, −A+tEi) at i = rungCount. The next three arcs continue around
						// the corners in turn.
						int p10 =				poly.Points.Add(new Vector2( vecDireR.x+p.y, vecDireR.y-p.x  ));
					}
					foreach( Vector2 p in vecOuterList )
					{
						int p11 =				poly.Points.Add(new Vector2( vecPosR.x+p.x, vecPosR.y+p.y  ));
					}
					foreach( Vector2 p in vecOuterList )
					{
						int p12 =				poly.Points.Add(new Vector2( vecMinusR.x-p.y, vecMinusR.y+p.x  ));
					}
					foreach( Vector2 p in vecOuterList )
					{
						int p13 =				poly.Points.Add(new Vector2( vecDireMinusR.x-p.x, vecDireMinusR.y-p.y  ));
					}
				
					foreach( Vector2 p in vecInnerList )
					{
						int p10 =				poly2.Points.Add(new Vector2( vecDireR.x+p.y, vecDireR.y-p.x  ));
					}
					foreach( Vector2 p in vecInnerList )
					{
						int p11 =				poly2.Points.Add(new Vector2( vecPosR.x+p.x, vecPosR.y+p.y  ));
					}
					foreach( Vector2 p in vecInnerList )
					{
						int p12 =				poly2.Points.Add(new Vector2( vecMinusR.x-p.y, vecMinusR.y+p.x  ));
					}
					foreach( Vector2 p in vecInnerList )
					{
						int p13 =				poly2.Points.Add(new Vector2( vecDireMinusR.x-p.x, vecDireMinusR.y-p.y  ));
					}
				}else
				{
					int Point0 =		poly.Points.Add(new Vector2( -B,-A ));
					int Point1 =		poly.Points.Add(new Vector2( B,-A));
					int Point2 =		poly.Points.Add(new Vector2( B, A ) );
					int Point3 =		poly.Points.Add(new Vector2( -B, A ) );

					// B and A shrink only after the outer rectangle is added, so the inner
					// rectangle is inset by t on every side.
					B -= t;
					A -= t;

					int Point_1 =		poly2.Points.Add(new Vector2( -B,-A ));
					int Point_2 =		poly2.Points.Add(new Vector2( B,-A));
					int Point_3 =		poly2.Points.Add(new Vector2( B, A ) );
					int Point_4 =		poly2.Points.Add(new Vector2( -B, A ) );
				}
				ret.Add(poly);
				ret.Add(poly2);
				return ret;
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}


		/// <summary>
		/// Dispatches on the exact schema string, and several labels share a builder. An unknown
		/// name returns null. Only StreightFrames also receives the name.
		/// </summary>
		private Poly2List CreateSectionalPoly(string schemaName, XmlNode node, int rungCount)
		{
			try
			{
				Poly2List ret=null;

				switch(schemaName)
				{
					case "SGSeries2-1":
						return L型形鋼2_1(node, rungCount);
					case "普通形鋼2-1":
					case "普通形鋼2-2":
					case "普通形鋼2-3":
					case "普通形鋼2-4":
					case "鉄骨HEBT2-1":
					case "鉄骨HMBT2-1":
					case "鉄骨NHTT2-1":
					case "鉄骨HTBT2-1":
						return HSection(node, rungCount);
					case "鉄骨丸鋼管TT2-1":
					case "円Y字管T2-1":
					case "円Y字管T2-2":
					case "丸鋼2-1":
					case "丸鋼2-2":
						return SolidT(node, rungCount);
					case "溝形鋼2-1":
						return Z型形鋼2_1(node, rungCount);
					case "H形鋼2-1":
						return H型形鋼2_1(node, rungCount);
					case "円Y字管U2-1":
						return U型形鋼2_1(node, rungCount);
					case "アングル2-1":
					case "アングル2-2":
						return W型形鋼(node, rungCount);
					case "円形鋼管2-1":
						return 円Y(node, rungCount);
					case "sQ利形2-1":
					case "角John形2-1":
					case "鉄骨丸鋼管旗2-1":
					case "円John形2-1":
						return StreightFrames(schemaName, node, rungCount);
					default:
						return ret;
				}
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Returns whatever the shared XmlManager finds, which callers pass on unchecked.
		/// </summary>
		private XmlNode Get_Schema_NAME_NODE( string series, string size )
		{
			return xm.GetSteelGirderInfo(series,size );
		}

		/// <summary>
		/// The first call creates the list with a single entry, BaseSteelGirder. Later calls return
		/// that same list.
		/// </summary>
		static public TypeList GetSteelGirderTypeList()
		{
			if( steelGirderTypeList == null )
			{
				steelGirderTypeList = new TypeList();
				int index = steelGirderTypeList.Add(typeof(Brivelin.AECPlus.Elements.Beams.BaseSteelGirder));
			}
			
			return steelGirderTypeList;
		}

		/// <summary>
		/// series serves as both the lookup key and the dispatch name, so it must equal a case
		/// label to yield geometry. If no entry is found, builders reading through GetDouble get 0
		/// for every dimension, while builders reading parameter lists return null.
		/// </summary>
		public static Poly2List CreateSectionalPoly(string series, string size, int cntRungs)
		{
			return Instance.CreateSectionalPoly( series, FindEntry(series, size), cntRungs );
		}

		/// <summary>
		/// The argument order here is node then series, unlike the private overload, which takes
		/// the name first.
		/// </summary>
		public static Poly2List CreateSectionalPoly(XmlNode xmlNode, string series, int cntRungs )
		{
			return Instance.CreateSectionalPoly( series, xmlNode, cntRungs );
		}

		public static XmlNode FindEntry( string series, string size)
		{
			return Instance.Get_Schema_NAME_NODE(series, size);
		}

		/// <summary>
		/// Returns xm.xd directly, the same document object the name queries below read.
		/// </summary>
		public static XmlDocument GetStructuralSteelSectionTable()
		{
			return xm.xd;
		}

		/// <summary>
		/// names and titles stay parallel by index. An entry without a name is skipped entirely,
		/// while a missing title is stored as "". If an exception occurs, both collections keep
		/// what was gathered before it.
		/// </summary>
		public static void GetNamesOfAllStructuralSteelSection(out System.Collections.Specialized.StringCollection names, out System.Collections.Specialized.StringCollection titles)
		{
			names = new System.Collections.Specialized.StringCollection();
			titles = new System.Collections.Specialized.StringCollection();
			try
			{
				// Matches elements with this tag anywhere in the document.
				string query = "//SectionalStreilSteelber";

				foreach( XmlNode node in xm.xd.SelectNodes(query) )
				{
					string name = "";
					string title = "";

					XmlNode addata = node.SelectSingleNode("att[@name=\'v_ì¬¼Ì\']");
					if( addata != null )
					{
						name = addata.Value;
					}
					addata = node.SelectSingleNode("att[@name=\'xptÆæª\']");
					if( addata != null ) 
					{
						title = addata.Value;
					}
				
					if( name.Length > 0 )
					{
						names.Add(name);
						titles.Add(title);
					}
				}
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// series is placed into the XPath as an element name, and only elements whose type
		/// attribute is 'user' are read. Each one adds its SectionalSteelShape attribute value if
		/// present. No matches give an empty collection; a series that is not a valid name raises
		/// an exception that is logged, and null is returned.
		/// </summary>
		public static System.Collections.Specialized.StringCollection GetNamesOfAllStructuralSteelSection(string series)
		{
			try
			{
				System.Collections.Specialized.StringCollection all = new System.Collections.Specialized.StringCollection();
				string path = "//" + series + "[@type=\'user\']";
				foreach( XmlNode node in xm.xd.SelectNodes(path) )
				{
					XmlNode addata = node.SelectSingleNode("@SectionalSteelShape");
					if( addata != null )
					{
						all.Add(addata.Value);
					}
				}

				return  all;
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log( null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}
	}
}
