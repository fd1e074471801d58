using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo.Collections;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;
using System;
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm.Views.Drawing.Legend
{
    /// <summary>
    /// Holds the legend data for one detail element: the built-in elements, the room boundaries and
    /// the U-value sections from its foil, plus copies of the elements, the boundaries and the room
    /// matrix.
    /// </summary>
    class DrawingLegend_Data
    {
        private PsiDetailElement _psiEl = null;

        private CyCore.IView _psiView = null;

        /// <summary>
        /// Kopie der 2DRoom-Matrix zur Dokumentation in der Zeichnungslegende
        /// </summary>
        private L2DRoomMatrix _matrixList =null;

        /// <summary>
        /// Liste der Elemente der Psi-Detailzeichnungen zur Legendendarstellung
        /// </summary>
        private BaseObjectCollList _elementList = null;

        /// <summary>
        /// Liste der U-Sebschnitte zur Legendendarstellung mit den Parametern aus den Element-Einstellungen
        /// </summary>
        private BaseObjectCollList _uSectionList = null;

        /// <summary>
        /// Liste der Raumfarben-Angaben zur Legendendarstellung der Angaben der Einbauten in den Räumen
        /// </summary>
        private BaseObjectCollList _roomColorList = null;

        /// <summary>
        /// Liste der Angaben der Elementen mit den evt durch Zuweisung neu generierten Daten.
        /// </summary>
        private BaseObjectCollList _elementList_Copy = null;

        /// <summary>
        /// Liste der Angaben der Grenzlinien  mit den evt durch Zuweisung neu generierten Daten
        /// </summary>
        private BaseObjectCollList _boundList_Copy = null;

        /// <summary>
        /// Fills every list once from the foil. The loop at the end also changes the U-value
        /// entries of the element's own room matrix.
        /// </summary>
        public DrawingLegend_Data(PsiDetailElement p, IView psiView)
        {
            _psiEl = p;
            _psiView = psiView;
            BaseObjectCollList tempElListData = new BaseObjectCollList();
            BaseObjectCollList tempBoundListData = new BaseObjectCollList();
            BaseObjectCollList tempULineListData = new BaseObjectCollList();
            // The three temporary lists are filled by SplitBgroup. The loops below assume the
            // boundary list holds only BoundaryElement and the section list only
            // UValueSectionElement, since they cast each item.
            PsiDetailElement.SplitObjectsWithUValues(p.Foil.BaseObjectList, tempElListData, tempBoundListData, tempULineListData);

            _elementList = new BaseObjectCollList();
            _roomColorList = new BaseObjectCollList();
            _uSectionList = new BaseObjectCollList();
            _elementList_Copy = new BaseObjectCollList();
            _boundList_Copy = new BaseObjectCollList();

            //Liste der Elemente mit der Info des Raumnummern gefüllt
            foreach (BaseObject bo in tempElListData)
            {
                var index = _elementList.Add(bo); //Einbauten wie Heizung, Lichtkuppel etc.
            }

            foreach (BoundaryElement bo in tempBoundListData)
            {
                var index =_roomColorList.Add(bo); //Raumfarben
            }

            foreach (BaseObject bo in tempULineListData)
            {
                _uSectionList.Add(bo); //Schnitte zur Bestimmung des U-Wertes
            }

            // The copy lists get the Clone results, while the lists above hold the same objects as
            // the foil.
            foreach (BaseObject bo in tempElListData)
            {
                _elementList_Copy.Add(bo.Clone() as BaseObject);
            }
            foreach (BoundaryElement bo in tempBoundListData)
            {
                _boundList_Copy.Add( (bo as BaseObject).Clone() as BoundaryElement);
            }

            // The matrix is copied here, before the loop below. The loop then edits
            // p.PsiProps.RoomMatrix, so this copy keeps the values from before the update.
            _matrixList = p.PsiProps.RoomMatrix.Clone() as L2DRoomMatrix;

            foreach (L2DPsi el in p.PsiProps.RoomMatrix.PsiValueList)
            {
               
                bool anyRemoved = false;
                foreach (L2DUValue l2dv in el.L2dUValueList)
                {
                    //Wertung für den Letter aus der Bezeichnungsliste ziehen
                    //letter ist bei den Bezeichnungen auch case-insensitive gespeichert.
                    UValueSectionElement elF = null;
                    // A U-value entry is matched to a section by its lettering. There is no break,
                    // so if several sections share a lettering, the last one in the list wins.
                    foreach (UValueSectionElement eluv in _uSectionList)
                    {
                        // String.Compare with no options uses a culture-sensitive, case-sensitive
                        // comparison. Zero means the two strings are equal.
                        if (String.Compare(eluv.UValProps.Lettering2, l2dv.name) == 0)
                        {
                            elF = eluv;
                            // A length the user has customized is kept. Only entries that are not
                            // customized take the current length and factor of the section.
                            if (l2dv.customizeLenght == false)
                            {
                                l2dv.lenght = eluv.UValProps.UValueLenght;
                            }

                            if (l2dv.customizeFactor == false)
                            {
                                l2dv.factor = eluv.UValProps.FxValue;
                            }

                            // The tag links the entry to the section it was matched with.
                            l2dv.tag = eluv;
                        }
                    }

                    //Ist der Buchstabe oder die Angaben verändert, kann das Segment nicht mit der gespeicherten Berechnung kompensiert werden.
                    if (elF == null)
                    {
                        anyRemoved = true;
                    }
                }

                // If even one entry has no matching section, the whole list of that psi entry is
                // cleared, not just the entry that failed to match.
                if (anyRemoved == true)
                {
                    el.L2dUValueList.Clear();
                }
            }
        }

        public PsiDetailElement PiPsiEl => _psiEl;

        public IView PiView => _psiView;

        public L2DRoomMatrix MatrixList { get => _matrixList; set => _matrixList = value; }

        public BaseObjectCollList ElementList { get => _elementList; set => _elementList = value; }

        public BaseObjectCollList USectionList { get => _uSectionList; set => _uSectionList = value; }

        public BaseObjectCollList RoomColorList { get => _roomColorList; set => _roomColorList = value; }

        public BaseObjectCollList ElementCopyList { get => _elementList_Copy; set => _elementList_Copy = value; }

        public BaseObjectCollList BoundCopyList { get => _boundList_Copy; set => _boundList_Copy = value; }

        #region help helpfull
        /// <summary>
        /// Hilfsmethode um dem Concept UserControls einzuhalten
        /// das UserControl, der Angaben in dieser Legende ist,
        /// einfach durch den Ort in der Visuellen Dokumenteneinteilung zu ermitteln.
        /// </summary>
        /// <param name="control"></param>
        /// <returns></returns>
        public static DrawingLegend_Data Get_Legenden_Daten_By_Boss(Control control)
        {
            // Walks up the parent chain to the first DrawingLegendDockContainer. Returns null if
            // the top is reached without finding one.
            Control parent = control.Parent;
            while (parent != null)
            {
                if (parent is DrawingLegendDockContainer )
                {
                    return (parent as DrawingLegendDockContainer).Dataholder;
                }

                control = parent;
                parent = parent?.Parent;
            }

            return null;
        }



        /// <summary>
        /// Hilfe um die nötigen Werte für die Farbdarstellung zu bestimmen. 
        /// Der Mindestwert ist oder close to Oberflächentemperatur, die für detaillierte Kondensationsbetrachtung auch auf der fTemp-Seite eingesetzt wird.
        /// Der Tauwert bleibt dabei noch außen vor, bzw. Max und Min.
        /// </summary>
        /// <returns>gibt wahr, wenn Raumfarben-Angaben vorhanden sind.</returns>
        public bool Colorize_GetMinAndMax(int roomIdx, int psiTemp, out double minVal, out double maxVal)        {
            //defaults
            minVal = double.MaxValue;
            // If no boundary has this room number, minVal stays at double.MaxValue and maxVal at
            // double.MinValue. The caller has to check for this.
            maxVal = double.MinValue;

            int count = 0;

            foreach (BoundaryElement bouEl in _roomColorList)
            {
                if (bouEl.BoundProps.RoomNumber == roomIdx)
                {

                    
                    // A psiTemp of 0 selects the psiTemp value; any other number selects fTemp.
                    switch (psiTemp)
                    {
                        case 0:
                            {
                                minVal = Math.Min(minVal, bouEl.BoundProps.Data.psiTemp);
                                maxVal = Math.Max(maxVal, bouEl.BoundProps.Data.psiTemp);
                                break;
                            }
                        default:
                            {
                                minVal = Math.Min(minVal, bouEl.BoundProps.Data.fTemp);
                                maxVal = Math.Max(maxVal, bouEl.BoundProps.Data.fTemp);
                                break;
                            }
                    }

                   
                }

                // This counts every boundary, not only those of the room. So the method returns
                // true whenever the list is not empty, even if no boundary matched.
                count++;
            }

            return count > 0;
        }

        #endregion help helpfull
    }
}
