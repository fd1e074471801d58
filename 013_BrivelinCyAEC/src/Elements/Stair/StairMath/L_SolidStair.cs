/*
 * Builds the solid geometry of a solid stair with landings. The base method first passes this
 * stair's properties to each flight. The flights' own solids are collected next. Each landing then
 * gets a covering slab with a flight-panel slab below it, and the panels of the flights next to it
 * are trimmed. Landing handrails are added last, and any exception is logged and yields null.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;



namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
	/// <summary>
	/// Klasse für eine L-förmige Massivtreppe mit Podest.
	/// </summary>
	public class L_SolidStair : LandingStaircaseBase
	{
		#region Constructors / Destructors

		/// <summary>
		/// Konstruktor
		/// </summary>
		public L_SolidStair(BaseStairProperties props)
			: base(props,eStairType.SolidStaircase)
		{

		}

		#endregion

		#region Overridings

		/// <summary>
		/// CalcFlights in the base class calls this with onStart true. Where a flight before a
		/// landing would leave less than this distance past its last whole going, that flight is
		/// shortened by it.
		/// </summary>
		protected override double GetLandingMinOffset(bool onStart, double stepHeight, double going, double thickness)
		{
			return A.SolidFlight.CalculateSlopeOffset(onStart,stepHeight,going,thickness);
		}
		/// <summary>
		/// Berechnung der Feststoffgeometrie der L-Treppe.
		/// </summary>
		/// <returns></returns>
		public override SolidCollList CreateSolids()
		{
			try
			{
				// Geometrie erstellen
				SolidCollList ans				= base.CreateSolids();

				// Ergebnisliste
				SolidCollList sl				= new SolidCollList();
				// The loops follow the mNextElement links from the first element rather than the
				// collection, because ReduceNotExistingStaircases relinks the chain around merged
				// flights.
				CurveBaseEleCollection elem		= this.CurveWalkingLine.Elements;
			
				/// Solidelement erstellen
				for (CurveBaseEle run = elem[0]; run != null; run = run.mNextElement)
				{
					// Compute stored a flight object in the tag of each linear element, so every
					// flight builds its own solids here. This pass runs before any landing is
					// handled.
					if (run is A.LinearStairCurve)
					{
						A.LinearStairCurve	xr				= run as A.LinearStairCurve;
						SolidCollList sc			= (xr.mTag as StaircaseBase).CreateSolids();
						if (sc != null)
							sl.AddRange(sc);
					}
				}
			
				for (CurveBaseEle run = elem[0]; run != null; run = run.mNextElement)
				{
					// Ist es ein Podestelement
					if (run is A.ArcStairCurve)
					{
						LandingElement arc			= run.Tag as LandingElement;
						Poly2 ret2					= arc.GetPoly2(this);

						// nur wenn da auch ein Poly2 zurückkommt
						if (ret2 != null)
						{
							// The covering slab spans from the landing level minus StepThickness
							// up to the landing level. For example, a level of 1.44 with a
							// thickness of 0.04 gives a slab from 1.40 to 1.44.
							Poly3 ret3					= new Poly3(ret2,arc.mLevelZ - this.mProps.StepThickness);
							ret3.Revert();
							Vector3 verts				= new Vector3(0.0,0.0,this.mProps.StepThickness);
						
							Vector3 start				= new Vector3(ret2.Points[0]);
							Vector3 end					= new Vector3(ret2.Points[(ret2.Points.Count-1)]);

							Solid solid					= new Solid();
						
						
							ret3.Closed					= true;
							solid.Sweep(ret3,verts,mProps.mMatCoveringID,mProps.mMatCoveringID,mProps.mMatCoveringID);
                            // texture mapping

                            Matrix34 m                  = Matrix34.FromTwoPointsInvers(start, end);
                            solid.TextureMatrixInverted = m;
							
							sl.Add(solid);

							// The panel slab sits directly under the covering. With a panel of
							// 0.18, a step of 0.04 and a level of 1.44, it spans 1.22 to 1.40. Its
							// top face takes the covering material.
							ret3							= new Poly3(ret2,arc.mLevelZ - this.mProps.FlightpanelThickness - this.mProps.StepThickness);
							ret3.Revert();
							verts							= new Vector3(0.0,0.0,this.mProps.FlightpanelThickness);

							solid							= new Solid();
						
						
							ret3.Closed						= true;
							solid.Sweep(ret3,verts,mProps.mMatCoveringID,mProps.mMatFlightpanelID,mProps.mMatFlightpanelID);

                            solid.TextureMatrixInverted     = new Matrix34(m);

							sl.Add(solid);

							// suche nach der folgenden treppe
							A.LinearStairCurve f							= run.mNextElement as A.LinearStairCurve;
							if (f != null)
							{
								A.SolidFlight st			= f.Tag as A.SolidFlight;
								// finale Podestkante ist noch am Ende zu beschneiden
								if (st != null && st.mFlightPanel != null)
								{
									// The box is StairWidth + 1 square and 1.0 high, centred on
									// the next flight's start point, with its top at this
									// landing's underside. With a width of 1.0 the box is 2.0 by
									// 2.0.
									double h							= 1.0;
									double xyc							= this.mProps.StairWidth + 1.0;

									Solid f2							= new Solid();
									f2.Box(new Vector3(xyc,xyc,h),
										mProps.mMatFlightpanelID,mProps.mMatFlightpanelID,
										mProps.mMatFlightpanelID);


									Vector2 point						= new Vector2();
									bool xxx3							= f.GetPositionXY(f.StartX,ref point);

									f2.Translate(point.x - 0.5 * xyc,point.y - 0.5 * xyc,
										arc.mLevelZ - this.mProps.FlightpanelThickness
										- this.mProps.StepThickness - h);

									st.mFlightPanel.Difference(f2);
								}
							}

							// suche nach der letzten treppe im vorgaenger-arc
							A.LinearStairCurve p							= run.mPrevElement as A.LinearStairCurve;
							if (p != null)
							{
								A.SolidFlight st				= p.Tag as A.SolidFlight;
								// finale Podestkante ist noch am Ende zu beschneiden
								if (st != null && st.mFlightPanel != null)
								{
									// The previous flight's panel loses a 1.0-high prism on the
									// landing's difference polygon, starting at the landing
									// underside.
									ret3							= new Poly3(arc.CreateDiffPoly2(this),
										arc.mLevelZ - this.mProps.FlightpanelThickness - this.mProps.StepThickness);

									verts							= new Vector3(0.0,0.0,1.0);
							
									Solid f2						= new Solid();
						
									ret3.Closed						= true;
									f2.Sweep(ret3,verts,mProps.mMatFlightpanelID,mProps.mMatFlightpanelID,mProps.mMatFlightpanelID);
									st.mFlightPanel.Difference(f2);
								}
							}
						}
					}
				}
				// Passing false marks both handrails as not wooden, so foot rails are built when
				// enabled.
				sl.AddRange(this.CreateLandingHandrails(false));

				return sl;
			}
			catch (Exception ex)
			{
				// Only the stack trace is logged, and callers get null instead of partial
				// geometry.
				Logging.Log(this,ex.StackTrace, LoggingType.Error);
				return null;
			}
		}


		/// <summary>
		/// Erstellt Ersatzgeometrie fuer ein Bodenaufzugsloch
		/// in diesem Bogen.
		/// </summary>
		/// <param name="holeFirst"></param>
		/// <param name="holeLast"></param>
		internal override void CutHoles(Solid holeFirst,Solid holeLast)
		{
			try
			{
				// Either hole may be null and is then skipped. The first hole is cut from the
				// first flight's panel and the last from the last flight's panel.
				if (holeFirst != null)
				{
					// links anhaengen.
					(this.Flights[0] as A.SolidFlight).mFlightPanel.Difference(holeFirst);
				}

				if (holeLast != null)
				{
					// rechts anhaengen.
					(this.Flights[this.Flights.Length - 1] as A.SolidFlight).mFlightPanel.Difference(holeLast);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this,ex.StackTrace, LoggingType.Error);
			}
		}

		#endregion
	}
}
