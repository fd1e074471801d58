using System;
using System.Collections.Generic;
using System.Diagnostics;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;



namespace Brivelin.CyAEC.Elements.Stair.StairMath
{

	/// <summary>
	/// Basisklasse fuer Treppen mit Podesten.
	/// </summary>
	public class LandingStaircaseBase : StaircaseBase
	{
		#region Data

		/// <summary>
		/// Elemente innerhalb der gewünschen Laufrichtung
		/// </summary>
		private StaircaseBase[] mFlightsList;
		/// <summary>
		/// Steigungshoehe berechnet
		/// </summary>
		private double mHeightStair;
		/// <summary>
		/// Anzahl Steigungen berechnet
		/// </summary>
		private int mStairSteps;
		/// <summary>
		/// Schrittmass berechnet
		/// </summary>
		private double mGoing;

		private eStairType	mStairType = eStairType.SolidStaircase;

		/// <summary>
		/// Bogenelemente
		/// </summary>
		private CurveBaseEleCollection mArcElements = new CurveBaseEleCollection();


		public LandingStaircaseBase(BaseStairProperties props,eStairType flightType)
			: base(props)
		{
			mStairType	= flightType;
		}



		#endregion

		#region non virtual methodes

		/// <summary>
		/// Abstand eines Austrittspunktes bei dieser Wendeltreppe von dem 
		/// Anfang oder Ende der gerade verlaufenden Teiltreppe
		/// </summary>
		/// <returns></returns>
		protected virtual double GetLandingMinOffset(bool onStart,double stepHeight,double going,double thickness)
		{
			// The base class keeps no minimum distance between the last step and a landing;
			// subclasses that need one return it here.
			return 0.0;
		}

		/// <summary>
		/// <see cref="StaircaseBase.GetCntGoings"/>
		/// </summary>
		/// <returns></returns>
		public override int GetCntGoings()
		{
			// One going per step except the first of each flight, so a staircase with N steps and
			// F flights has N - F goings; for example 18 steps in 2 flights gives 16.
			return this.mProps.StairSteps - Flights.Length;
		}

		
		public override bool ChangeGoing(double newGoing, int index)
		{
			double prec = 0.00001;

			/// Sicherung der alten Einstellungen, sowie aktuell berechnete Werte
			BaseStairProperties safeProps = this.mProps.Clone() as BaseStairProperties;

			// A second model is built from a clone of the properties, so the search can try
			// lengths on the copy and this instance only changes once the target going is met.
			LandingStaircaseBase safeCopy = BaseStair.NewStairModel(safeProps) as LandingStaircaseBase;
			bool x = safeCopy.Compute();
			bool y = Compute();

			/// Ermittlung wie sich das Schrittmass veraendert hat
			double difference = newGoing - safeProps.Going;

			/// Ermittlung der Anzahl der Schritte ausserhalb der gewünschen 
			/// Laufrichtung und Differenz der Laenge bilden
			int ccntStepsOutOf			= safeProps.StairSteps-safeCopy.Flights.Length;

			/// Distanz und Anzahl der Schritte ausserhalb die Laufrichtung berechnen
			double deltaLenght = ccntStepsOutOf * difference;

			/// Versuch die Stufen aus dem bogen zu entfernen um das 
			/// gewuenschte Schrittmass zu erreichen
			for (int testIter=0; testIter < 100; testIter++)
			{
				// Iterative search with at most 100 tries: each try stretches or shrinks the copy
				// by the going difference times the number of goings, then measures the going that
				// actually came out.
				if (safeCopy.ChangeStairLenght(deltaLenght, index))
				{
					double differenceReal = newGoing - safeCopy.mProps.Going;
					if (Util.Abs(differenceReal) < prec)
					{
						// Once the copy is within prec of the wanted going, its values are taken
						// over and this instance is recomputed with a tiny length change so that
						// its flights and landings are rebuilt.
						this.mProps.CopyValuesFrom(safeCopy.mProps);
						bool ret = this.ChangeStairLenght(0.00001, index);
						if (ret)
							this.mProps.Going = newGoing;
						return ret;
					}
					else
					{
						// The flight count can change after a length change, so the number of
						// goings is counted again before the next correction.
						ccntStepsOutOf	= safeProps.StairSteps-safeCopy.Flights.Length;
						deltaLenght = differenceReal * ccntStepsOutOf; 
						// If the error hardly moved since the last try, one extra going is added
						// to the correction so that the search does not stall.
						if (Util.Abs(differenceReal - difference) < 0.001)
							deltaLenght += differenceReal;
						difference = differenceReal;
					}
				}
			}
			// Returns false when 100 tries do not reach the wanted going; this instance is then
			// left unchanged.
			return false;
		}


		#endregion

		#region non virtual methodes


		/// <summary>
		/// Treppengelaender fuer diesen Bogen erzeugen.
		/// </summary>
		protected SolidCollList CreateLandingHandrails(bool wooden)
		{
			
			// Entfernungen ermitteln, wo das Handlaeufe auf dem Podest abbiegen sollen
			double distLeft		= this.mProps.HandrailLeft.HandrailWidth / 2;
			// The handrails run at half the handrail width outside the stair borders, so the
			// turning points on the landing are measured on these offset curves.
			double distRight	= this.mProps.HandrailRight.HandrailWidth / 2;

			// Handlaufkurven erstellen
			StairCurve borderLeft	= CreateHandrailCurve(-distLeft , 0.1,this.CurveBorderLeft);
			StairCurve borderRight	= CreateHandrailCurve(distRight , 0.1,this.CurveBorderRight);

			// Ergebnismenge
			SolidCollList sc		= new SolidCollList();
			
			// Laeuft zwischen den einzelnen Teiltreppen.
			for (CurveBaseEle run = this.CurveWalkingLine.Elements[0]; run != null; run = run.mNextElement)
			{
				// Ist es ein Podestelement im Bogen. (Verbindungsteil zwischen Treppen)
				if (run is A.ArcStairCurve)
				{
					// Only connecting elements carry a landing in their tag, which Compute assigns
					// before this method runs.
					LandingElement arc = run.Tag as LandingElement;
					// Projezierungspunkte und ggf auch Zonenenden des Podestelements ermitteln
					// wo das Handlaeufe auf dem Podest abbiegen sollen.

					double lpStart		= 0.0;
					double lpEnd		= 0.0;
					double rpStart		= 0.0;
					double rpEnd		= 0.0;
					bool res		= arc.GetBorderDistances(borderLeft,borderRight,out lpStart,out lpEnd,out rpStart,out rpEnd);
					

					// The wooden flag is written back into the shared handrail properties, so it
					// stays set for any later use of these properties.
					this.mProps.HandrailLeft.WoodenHandrail		= wooden;
					// Linkes Gelaender auf dem Podest erstellen?
					if (this.mProps.HandrailLeft.CreateHandrail)
					{

						// Handlauf auf dem Podestelement erzeugen.
						if (this.mProps.HandrailLeft.Handrail)
						{
							SolidCollList sc2	= arc.CreateRailSolids(lpStart,lpEnd,borderLeft,this.mProps.HandrailLeft,true);
							sc.AddRange(sc2);
						}
						// Wooden handrails get no foot rail, only the top handrail.
						if (!this.mProps.HandrailLeft.WoodenHandrail)
						{
							// Handlauf auf dem Podestelement erzeugen.
							if (this.mProps.HandrailLeft.Foodrail)
							{
								SolidCollList sc2	= arc.CreateRailSolids(lpStart,lpEnd,borderLeft,this.mProps.HandrailLeft,false);
								sc.AddRange(sc2);
							}
						}
						// einen zweidimensionalen Poly bauen als Schatten für die Stäbe
						Vector2List pppp 	= new Vector2List();
						// The two points hold the start and end of the landing along the border,
						// both at the landing height, and serve as a two-dimensional outline for
						// the rail bars.
						double z			= arc.mLevelZ;
						pppp.Add(new Vector2(lpStart,z));
						pppp.Add(new Vector2(lpEnd,z));
						SolidCollList sc3 = PlaceStaves(true,this.mProps.HandrailLeft,borderLeft,pppp);
						sc.AddRange(sc3);
					}

					this.mProps.HandrailRight.WoodenHandrail	= wooden;
					// Rechtes Gelaender auf dem Podest erstellen?
					if (this.mProps.HandrailRight.CreateHandrail)
					{

						// Handlauf auf dem Podestelement erzeugen.
						if (this.mProps.HandrailRight.Handrail)
						{
							SolidCollList sc2	= arc.CreateRailSolids(rpStart,rpEnd,borderRight,this.mProps.HandrailRight,true);
							sc.AddRange(sc2);
						}

						if (!this.mProps.HandrailRight.WoodenHandrail)
						{
							// Handlauf auf dem Podestelement erzeugen.
							if (this.mProps.HandrailRight.Foodrail)
							{
								SolidCollList sc2	= arc.CreateRailSolids(rpStart,rpEnd,borderRight,this.mProps.HandrailRight,false);
								sc.AddRange(sc2);
							}
						}

						Vector2List pppp 	= new Vector2List();
						double z			= arc.mLevelZ;
						pppp.Add(new Vector2(rpStart,z));
						pppp.Add(new Vector2(rpEnd,z));
						SolidCollList sc3 = PlaceStaves(false,this.mProps.HandrailRight,borderRight,pppp);
						sc.AddRange(sc3);
					}
				}
			}
			
			// Ergebnis zurückgeben
			return sc;
		}

		#endregion

		#region Update parameter.

		/// <summary>
		/// Spreads the steps over the flights for a walking line length L and returns the length
		/// error of the last flight. A negative result means the last flight ends short of its
		/// element by that much; 0.0 also comes back when no rise-to-run ratio is found or the
		/// chain is broken.
		/// </summary>
		private double CalcFlights(double L)
		{
			this.mHeightStair	= 0.0;
			this.mStairSteps	= 0;
			this.mGoing			= 0.0;


			if (mProps.StairSteps < 1)
			{
				// With no preset step count, the count, rise and going come from the optimum
				// rise-to-run ratio for this height and length.
				if (!StaircaseBase.ComputeOptimumRiseToRunRatio(mProps.StairHeight,L,out this.mStairSteps,out this.mHeightStair,out this.mGoing))
					return 0.0;
			}
			else
			{
				this.mStairSteps	= mProps.StairSteps;
				this.mHeightStair	= mProps.StairHeight / this.mStairSteps;
				// N steps give N - 1 goings along the walking line; for example L = 4.0 with 17
				// steps gives a going of 0.25.
				this.mGoing			= L / (this.mStairSteps - 1);
			}

			// Sammelt die Paare um die Laufrichtung (Element und NR-Element)
			CurveBaseEleCollection elem		= this.CurveWalkingLine.Elements;
			int cntElements							= elem.Count - 1;
			int cntSteps							= 0;
			double errorHeight						= 0.0;

			double minOffsetStart					= this.GetLandingMinOffset(true,this.mHeightStair,this.mGoing,this.mProps.FlightpanelThickness);
			// Durchlaeuft alle Laufrichtungen
			for (CurveBaseEle run = elem[0]; run != null; run = run.mNextElement)
			{
				// Ist das aktuelle Element ein Element in Laufrichtung
				if (run is A.LinearStairCurve)					
				{
					A.LinearStairCurve arc			= run as A.LinearStairCurve;
					A.ArcStairCurve prev			= arc.mPrevElement as A.ArcStairCurve;
					A.ArcStairCurve next			= arc.mNextElement as A.ArcStairCurve;
					int index					= elem.IndexOf(run);


					// Every flight except the last needs a landing after it, and every flight
					// except the first needs a landing before it; otherwise the chain is invalid.
					if (index < cntElements	&& next == null)
						return 0.0;
					if (index > 0 && prev == null)
						return 0.0;

					double len				= arc.GetElemLenght();


					int  steps			= (int)(len / this.mGoing);
					// If the rest at the end of a flight is shorter than the minimum landing
					// offset, the flight is shortened by that offset so that one step fewer fits.
					// For example, a length of 2.40 with a going of 0.25 leaves 0.15, and a
					// minimum offset of 0.20 then leaves room for only 8 steps.
					if (index < cntElements	&& len - steps * mGoing < minOffsetStart - 0.01)
					{
						len		-= minOffsetStart;
						steps	= (int)(len / this.mGoing);
					}
					cntSteps				+= steps + 1;

					// The part of the element not covered by goings becomes the start offset of
					// the next landing.
					double offset			= arc.GetElemLenght() - steps * this.mGoing;

					// Parameter setzen.
					StaircaseBase sc	= arc.Tag as StaircaseBase;
					sc.mProps.StairHeight	= (steps + 1) * this.mHeightStair;
					sc.mProps.StairSteps	= steps + 1;
					sc.mProps.Going			= this.mGoing;
					sc.mProps.StepHeight	= this.mHeightStair;


					// Ist es nicht das letzte Element der Laufrichtung, so lass dessen Ende von einem Zwischenpodestelement abhaengen
					if (next != null)
					{
						LandingElement nextLand	= next.Tag as LandingElement ;
	            
						nextLand.mOffsetStart	= offset;
						// The landing sits at the height of all steps counted so far, including
						// the first step of each flight.
						nextLand.mLevelZ		= this.mHeightStair * cntSteps;
						sc.mCurveEndKind			= A.CurveEndKind.M;
					}
					else
					{
						// soviele Schritte zuviell?
						int correctionSteps	= cntSteps - mStairSteps;
						// The last flight takes off any steps beyond the total, so the sum over
						// all flights equals the wanted step count.
						steps	-= correctionSteps;

						// Laengenabweichung setzen
						errorHeight				= steps * this.mGoing - arc.GetElemLenght();
						sc.mProps.StairSteps -= correctionSteps;
						sc.mProps.StairHeight	= sc.mProps.StairSteps * this.mHeightStair;
					}
				}
			}

			return errorHeight;
		}

		/// <summary>
		/// Wenn die einzelnen Treppenelemente zu kurz sind
		/// werden diese zu einem zusammengefasst.
		/// </summary>
		private void ReduceNotExistingStaircases()
		{
			// Any error in unlinking is only logged, and the walking line is left as far as it
			// got.
			try
			{
				for (CurveBaseEle run = this.CurveWalkingLine.Elements[0]; run != null; run = run.mNextElement)
				{
					if (run is A.LinearStairCurve)
					{
						// A middle flight that is too short, or that is marked even by Compute, is
						// removed; the landing before it is stretched to the end of the next
						// landing.
						if (run.mPrevElement != null && run.mNextElement != null
							&& (run.mEven || run.GetElemLenght() <= this.mProps.MinDistanceToNextLanding))
						{
							LandingElement landPrev		= run.mPrevElement.Tag as LandingElement;

							LandingElement landNext		= null;
							for (CurveBaseEle next = run.mNextElement; next != null && landNext == null; next = next.mNextElement)
								landNext				= next.Tag as LandingElement;

							if (landNext != null)
							{
								CurveBaseEle prev		= run.mPrevElement;
								// The element after the next landing is joined directly to the
								// landing before the removed flight, which takes the removed
								// flight and the next landing out of the chain.
								CurveBaseEle after		= landNext.mParent.mNextElement;

								landPrev.mEndX			= landNext.mEndX;

								run.mNextElement		= after;
								prev.mNextElement		= after;
								after.mPrevElement		= prev;

							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}
		#endregion
			

		/// <summary>
		/// Interne Parameter neu berechnen und treppenelement-array erstellen
		/// </summary>
		/// <returns></returns>
		public override bool Compute()
		{
			try
			{
				// Kurven neu bilden
				if (!CreateCurves(true,false))
					return false;
			
				double sumLenght	= 0.0;
			
				// Kurven pro mittlerem Schrittmass bilden.
				StairCurve mid		= this.CurveWalkingLine;

				// The even marks are cleared before the loop so that only flights found too short
				// in this run get merged.
				foreach (CurveBaseEle next in mid.Elements)
					next.mEven		= false;

				CurveBaseEleCollection list	= null;

				// gibt an, wie oft der Algorithmus zur erstellung des Schrittmasses durchlaufen wurde
				// fuer jeden Durchlauf, werden Podestteile nach unten gezogen.
				int cnt	= 0;
				do 
				{
					++cnt;
					sumLenght	= 0.0;
					this.mArcElements.Clear();
					// Parameter neu berechnen.
					mid.Calc();

					// The landing tags are created anew on each run because Calc rebuilds the
					// walking line elements.
					foreach (CurveBaseEle next in mid.Elements)
					{
						if (next is A.ArcStairCurve)
							next.mTag = new LandingElement(next,this);
						else
							next.mTag = null;
					}

					this.ReduceNotExistingStaircases();

					// damit wird ein elementbasiertes Array aufgebaut, das aber leere stellen hat (die NR elemente)
					list	= new CurveBaseEleCollection();
					// nun geht man also durch die Elemente des Gesamen Elementarrays und fuegt in einem "Sub-Array"
					// kopien der drumliegenden Treppenelemente rein
					for (CurveBaseEle search = mid.Elements[0]; search != null; search = search.mNextElement)
					{
						Trace.WriteLine(search.ToString());
						// nur wenn es Standardtreppenelemente sind
						if (search is A.LinearStairCurve)
						{
							// Each flight gets its own copy of the properties, with an empty input
							// polygon, which is later filled with the start and end points of that
							// flight.
							BaseStairProperties pp	= this.mProps.Clone() as BaseStairProperties;
							pp.InputPolygon.Points.Clear();

							switch (mStairType)
							{
								case eStairType.WoodenStaircase:
								case eStairType.WoodenLanding:
								{
									StaircaseBase newStl			= new A.WoodenFlight(pp);
									newStl.mIsLandingFlight				= true;
									search.mTag						= newStl;
									break;
								}
								default:
								{
									StaircaseBase newStl			= new A.SolidFlight(pp);
									newStl.mIsLandingFlight				= true;
									search.mTag						= newStl;
									break;
								}
							}
							
							
							list.Add(search);
							sumLenght					+= search.GetElemLenght();

						}
						else
						{
							this.mArcElements.Add(search);
						}
					}

					double errFlight	= 0.0;
					// Each landing adds 0.4 to the length that the going is spread over.
					double cumulateLenght			= sumLenght + this.mArcElements.Count * 0.4;
					// At most 20 tries to find a length at which the last flight does not
					// overshoot. The first 10 tries take off half of the error each time; the
					// later ones take off 0.1 each.
					for (int testIt=0;testIt < 20;testIt++)
					{
						errFlight		= this.CalcFlights(cumulateLenght);
						if (errFlight < 0.0)
						{
							// Laengenkorrekturparameter am letzten Element setzen, damit die Berechnung von vorne aufsetzen 
							// kann.
							double offsetEndLast		= -errFlight;
							// A shortfall at the last flight is kept as the end offset of the last
							// landing, so the next flight starts that much further along.
							if (this.mArcElements.Count > 0)
							{
								LandingElement last				= (this.mArcElements[this.mArcElements.Count - 1] as A.ArcStairCurve).Tag as LandingElement;
								last.mOffsetEnd					= offsetEndLast;
							}
							break;
						}
						else
						{
							// Letztes Schrittmass auf die Laengendifferenz berücksichtigen
							if (testIt < 10)
								cumulateLenght		-= 0.5 * errFlight;
							else
								cumulateLenght		-= 0.1;
						}
					}

					// Wenn bei einem Bogen nur eine Stufe rauskommt das ganze nochmal
					// wiederholen und diesen bogen zum "letzen" bogen auszuzeichnen
					bool bReload								= false;
					foreach (CurveBaseEle testFlights in list)
					{
						// A flight with fewer than 2 steps is marked for merging and the whole
						// layout runs once more; the cnt check limits this to one repeat.
						if ((testFlights.mTag as StaircaseBase).mProps.StairSteps < 2 && cnt < 2)
						{
							testFlights.mEven				= true;
							bReload								= true;
						}
					}
					if (!bReload)
						break;
				
				} while(true);

				// Endparameter setzen
				// Wenn mann die Stufenanzahl nicht vorgeben will, wird der Parameter bestimmt
				if (this.mProps.StairSteps < 1)
				{
					this.mProps.StairSteps = this.mStairSteps;
				}

				this.mProps.Going							= this.mGoing;
				this.mProps.StepHeight						= this.mHeightStair;
				this.mProps.StairLength						= this.CurveWalkingLine.Lenght;


			
				/// Flightliste erstellen
				this.mFlightsList					= new StaircaseBase[list.Count];
			
				for (int i=0; i < mFlightsList.Length; i++)
				{
					// Startpunkt auf dem Grundriss.
					Vector2 p						= new Vector2();
					// Endpunkt auf dem Grundriss.
					Vector2 p2						= new Vector2();
					CurveBaseEle dummy				= list[i];
					StaircaseBase tos				= dummy.mTag as StaircaseBase;
					BaseStairProperties xx			= tos.mProps;
				
					xx.InputMode					= eStairSide.Center;

					// The names are swapped: next holds the landing before this flight, and prev
					// holds the landing after it.
					A.ArcStairCurve next					= dummy.mPrevElement as A.ArcStairCurve;
					A.ArcStairCurve prev					= dummy.mNextElement as A.ArcStairCurve;

					if (tos.mProps.StairSteps < 1)
						return false;	

					double levelStart               = 0.0;
					// vom Ende, um den Offset verkuerzen
					double effStart					= dummy.StartX;
					double effEnd					= dummy.EndX;

					// Start im Parameter Raum berechnen
					// Damit die Grenze der Treppe auch bei Podestelementen exakt stimmt
					// muss der Anfang des Bogens verschoben werden.
					if (next != null)
					{
						LandingElement landPrev			= next.Tag as LandingElement;
						// The flight starts after the end offset of the landing before it and at
						// that landing's height.
						effStart						+= landPrev.mOffsetEnd;
						levelStart						= landPrev.mLevelZ;
						tos.mXOffset							= effStart;
					}


					if (prev != null)
					{
						LandingElement next2			= prev.Tag as LandingElement;
						// The flight ends short of the element by the start offset of the landing
						// that follows.
						effEnd							-= next2.mOffsetStart;
					}				

                                

					// Start im Raum berechnen
					bool suc0			= dummy.GetPositionXY(effStart,ref p);
					bool suc1   		= dummy.GetPositionXY(effEnd,ref p2);
					// Laengen setzen.
					double lenght						= list[i].GetElemLenght();
					xx.StairLength						= lenght;
                    // Treppenniveau fuer vorgelagertem Podest
					xx.LevelStart						= levelStart;
					// Einfuegen Start und Endpunkte
					int pup								= xx.InputPolygon.Points.Add(new Vector3(p));
					int pup2							= xx.InputPolygon.Points.Add(new Vector3(p2));


					// Treppe berechnen und ggf. Randprojektion durchfuehren.
					if (tos.CreateCurves(true,true))
					{
						tos.DistributeSteps();
						if (!tos.ProjectingTheDisorationEdgesToTheBorder())
							return false;
					}

					// setzen im Array als Verweis.
					this.mFlightsList[i]				= tos;
				}
				
				// Erfolg zurueckliefern
				return true;

			}
			catch
			{
				return false;
			}
		}

        


		public override bool ComputeRiseToRunRatio(double height, double len, out int cntSteps, out double heightStep, out double going)
		{
			cntSteps			= 0;
			// Default values that are returned if Compute fails.
			heightStep			= 0.16;
			going				= 0.26;

			if (this.Compute())
			{
				int cnt				= 0;
				foreach (StaircaseBase l in this.mFlightsList)
					cnt				+= l.mProps.StairSteps;

				// Step height and going are read from the first flight, since CalcFlights gives
				// every flight the same values.
				heightStep			= this.mFlightsList[0].mProps.StepHeight;
				going				= this.mFlightsList[0].mProps.Going;
				cntSteps			= cnt;
				return true;
			}
			return false;
		}


		/// <summary>
		/// Erstellung Feststoffgeometrie
		/// </summary>
		/// <returns></returns>
		public override SolidCollList CreateSolids()
		{
			this.mProps.CheckValues();
			// Parameter übergeben.
			foreach (StaircaseBase sl in this.mFlightsList)
			{
				// Passes the global properties down to each flight; this base method builds no
				// solids and returns null.
				sl.mProps.SetLocal(this.mProps);
			}

			return null;
		}

		public override StairStepBaseCollection GetSteps(StairStepBase stepTemplate)
		{
			try
			{
				StairStepBaseCollection final		= new StairStepBaseCollection();

				// Returns null for the whole collection if any flight or its border curves are not
				// ready, instead of returning only part of the steps.
				if (this.mFlightsList == null)
					return null;

				foreach (StaircaseBase l in this.mFlightsList)
				{
					if (l == null)
					{
						return null;
					}
					if (l.CurveBorderLeft == null || l.CurveBorderRight == null)
					{
						return null;
					}
					if (l.CurveBorderLeft.Stairs == null || l.CurveBorderRight.Stairs == null)
					{
						return null;
					}

					final.AddRange(GetSteps(stepTemplate,l));
				}
				return final;
			}
			catch (Exception ex)
			{
				Logging.Log(this,ex.StackTrace, LoggingType.Error);
				return null;
			}
		}



		public override Poly2 AperturePoly(double roomheight)
		{
			Poly2 ret		= null;
			Vector2 possi	= this.GetDistanceOfStep(roomheight);

			if (possi != null)
			{
				ret					= StairStepBase.GetPoly2(0.0,possi.x
					,this.CurveBorderLeft.Lenght,this.CurveBorderLeft,
					possi.y,this.CurveBorderRight.Lenght,this.CurveBorderRight);
			}
			else
				ret					= StairStepBase.GetPoly2(0.0,0.0,
					this.CurveBorderLeft.Lenght,this.CurveBorderLeft,
					0.0,this.CurveBorderRight.Lenght,this.CurveBorderRight);



			

			// The polygon is turned counterclockwise and closed, so its orientation does not
			// depend on the direction of the borders.
			if (ret == null)
				return null;

			if (ret.SignedArea < 0.0)
				ret.Revert();
			ret.Closed		= true;

			return ret;
		}

		public override Vector2 GetDistanceOfStep(double roomheight)
		{

			StairStepBaseCollection final	= new StairStepBaseCollection();
			
			int  mCounter					= 0;
			int  mArcCounter				= 0;
			double AccZlevel				= 0.0;

			foreach (StaircaseBase l in this.mFlightsList)
			{
				// The steps collection is cleared after each flight, so iStep indexes the steps of
				// the current flight only.
				final.AddRange(GetSteps(new StairStepBase(null,0),l));

				int iStep					= 0;
				foreach (StairStepBase sb in final)
				{
					// Step heights are relative to their flight; AccZlevel adds the height of the
					// landing below.
					double curStepHeight	= sb.ZLevel + AccZlevel;

					// The first step where the room height minus the step height is below the
					// headroom limit marks where the opening starts on both borders.
					if (roomheight - curStepHeight < this.mProps.Headway)
					{
						double x1				= 0.0;
						double x2				= 0.0;
						Vector2 p2l				= new Vector2();
						Vector2 p2r				= new Vector2();

						sb.BorderLeft.GetPoint(sb.BorderLeft.Stairs[iStep].mDistance,ref p2l);
						sb.BorderRight.GetPoint(sb.BorderRight.Stairs[iStep].mDistance,ref p2r);

						Vector2 tmp				= new Vector2();
						
						int xxx					= this.CurveBorderLeft.PointXOnLine(p2l,p2r,
							ref x1,ref tmp,1e-08);
						if (xxx < 0)
							return null;
						xxx						= this.CurveBorderRight.PointXOnLine(p2l,p2r,
							ref x2,ref tmp,1e-08);
						if (xxx < 0)
							return null;


						return new Vector2(x1,x2);
					}
					iStep++;
				}

				// Ist am Ende innerhalb der Arrayliste noch eine Landingsliste haengen?
				final.Clear();
				
				// Between two flights, the landing is checked for headroom before the next flight.
				if (mCounter < this.mFlightsList.Length-1)
				{
					LandingElement last		= this.mArcElements[mArcCounter].Tag as LandingElement;
					double extraHeight		= last.mLevelZ;
					if (roomheight - extraHeight < this.mProps.Headway)
					{
						double x1				= 0.0;
						double x1End			= 0.0;
						double x2				= 0.0;
						double x2End			= 0.0;
						

						if (last.GetBorderDistances(this.CurveBorderLeft,this.CurveBorderRight,out x1, out x1End, out x2, out x2End))
						{
							return new Vector2(x1,x2);
						}

						return null;
					}
					AccZlevel					= last.mLevelZ;
					mArcCounter++;
				}
				mCounter++;
			}
			return null;
		}



		#region Properties

		/// <summary>
		/// Temporaeres Array der enthaltenden Treppenelemente.
		/// </summary>
		public override StaircaseBase[] Flights
		{
			get{ return this.mFlightsList;}
		}

		/// <summary>
		/// Elemente des Bogens
		/// </summary>
		public override CurveBaseEleCollection ArcElements
		{
			get {return this.mArcElements;}
		}
		#endregion

		/// <summary>
		/// Feststoffersatzgeometrie.
		/// </summary>
		/// <param name="offset"></param>
		/// <param name="addHeight"></param>
		/// <param name="aboveStair">wird obere oder untere Oberfläche erstellt.</param>
		/// <param name="tPoints"></param>
		/// <returns></returns>
		public override Solid ReplacementSolid(double offset,double addHeight,bool aboveStair,out SolidCollList tPoints)
		{
		    try
		    {
			    tPoints				= null;
				
				// Answer-List
				Solid final			= new Solid();
				// Einzelteile der Antwort
				SolidCollList pieces= new SolidCollList();

				// Parameter initialisieren.
				CurveBaseEleCollection elem		= this.CurveWalkingLine.Elements;
				// The total height is the end level of the last flight plus addHeight.
				double hight					= this.Flights[this.Flights.Length-1].mProps.LevelEnd + addHeight;
				int					cntArc		= 0;
				// Steigungswinkel
				double forOffsetWinkel			= Util.Atan2(this.mProps.StepHeight,this.mProps.Going);
				// Versatz senkrecht zur Steigung
				double helpOffset				= offset / Util.Cos(forOffsetWinkel);
				double level					= this.mProps.LevelStart - helpOffset;


			    // Laufe durchgeht alle Treppenelemente
			    for (CurveBaseEle run = elem[0]; run != null; run = run.mNextElement)
			    {
				    if (run is A.LinearStairCurve)
				    {

					    // Alles dazwischen erledigt eine schon bestehende Treppen klasse.
					    StaircaseBase stl		= run.mTag as StaircaseBase;
					    double newAddHight		= hight - (level + stl.mProps.StairHeight) - offset;

					    // Letztes Element
					    if (cntArc >= this.Flights.Length - 1)
						    newAddHight			= addHeight + helpOffset - offset;

					    // Solidersatzgeometrie
					    Solid s				= stl.ReplacementSolid(offset,newAddHight,true,out tPoints);
						
					    s.Translate(0.0,0.0,level + helpOffset);

					    pieces.Add(s);

					    level						+= stl.mProps.StairHeight;
					    cntArc						++;
			    	}
			    }




			    cntArc = 0;
			    // Laufe durchgeht alle Landingelemente
			    for (CurveBaseEle run = elem[0]; run != null; run = run.mNextElement)
			    {
				    if (run is A.LinearStairCurve)
					    cntArc						++;
				    // Ist es ein Podestelement
				    if (run is A.ArcStairCurve)
				    {
					    LandingElement arc			= run.Tag as LandingElement;
					    Poly2 ret2					= arc.GetPoly2(this);

					    if (ret2 != null)
					    {

						    // Wo im Raum liegt die Unterkante des Podestes

						    double zPoint				= arc.mLevelZ - offset - this.mProps.StepThickness;

						    Poly3 ret3					= new Poly3(ret2,zPoint);
						    ret3.Revert();

						    double topsPoint			= hight - zPoint - offset - this.mProps.StepThickness;
						    Vector3 verts				= new Vector3(0.0,0.0,topsPoint);

						    Solid tp					= new Solid();
						
						
						    ret3.Closed					= true;
						    tp.Sweep(ret3,verts,-1,-1,-1);

						    Solid finalPP				= new Solid(tp);

						    // The landing block is cut out of all flight pieces built so far, so
						    // that they do not overlap before the final union.
						    foreach (Solid s in pieces)
							    s.Difference(tp);

						    pieces.Add(finalPP);

						    // suche nach der folgenden treppe
						    A.LinearStairCurve f2				= run.mNextElement as A.LinearStairCurve;
						    if (f2 != null)
						    {
							    A.SolidFlight ss		= f2.Tag as A.SolidFlight;

							    if (ss != null && ss.mFlightPanel != null)
							    {
								    // finale Podestkante ist noch am Ende zu beschneiden
								    double h			= 1.0;
								    double xyc			= this.mProps.StairWidth + 1.0;

								    Solid s				= new Solid();
								    s.Box(new Vector3(xyc,xyc,h),-1,-1,-1);

								    Vector2 point		= new Vector2();
								    f2.GetPositionXY(f2.StartX,ref point);

								    s.Translate(point.x - 0.5 * xyc,point.y - 0.5 * xyc,zPoint - h);

								    // The box is placed under the start of the following flight
								    // and cuts that flight's piece, since cntArc counts the
								    // flights before it.
								    pieces[cntArc].Difference(s);
							    }
						    }
                        
					    }
				    }
			    }

			    // Gesamtresultat erzeugen
			    foreach (Solid s in pieces)
			    {
				    final.Union(s);
			    }

			    // Below the stair, the result is the prism over the whole floor plan minus the
			    // solid above the stair.
			    if (aboveStair)
			    {
				    return final;
			    }

			    Poly2 wball			= new Poly2();
			    wball.Points.AddRange(this.CurveBorderLeft.GetPointsXY().Points);
			    Poly2 mball			= new Poly2();
			    mball.Points.AddRange(this.CurveBorderRight.GetPointsXY().Points);
			    // Right border points are added in reverse order, so that the two borders together
			    // make one closed outline.
			    for (int i= mball.Points.Count-1; i >= 0 ; i--)
				    wball.Points.Add(mball.Points[i]);
			
			    wball.Closed				= true;
			    if (wball.SignedArea < 0.0)
				    wball.Revert();

			    Solid bball			= new Solid();
			    Vector3 k			= new Vector3(0.0,0.0,hight);
			    bball.Sweep(new Poly3(wball,this.mProps.LevelStart),k,-1,-1,-1);
			    bball.Translate(0.0,0.0,-addHeight);
			    bball.Difference(final);

			    return bball;
		    }
			catch
			{
				// Any failure is reported as an argument error with a localized message.
				throw new BaseArgumentException(ResourceHelper.GetString(MessageKey.Get(10402)));
			}
		}




	}
}
