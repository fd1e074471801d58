using System;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using DraraLio;

namespace HeatElements
{
    ///<summary>
    /// Element oder Elementpaar im Wärmeleitungsmodell
    /// 
    /// Diese Klasse fasst ein oder zwei Elemente zusammen und liefert deren Wärmestrom, Temperaturdifferenz und Temperaturgradienten. Bei zwei Elementen werden die Werte beider Elemente kombiniert.
    ///</summary>
    internal class ElementPair
    {
        /// <summary>
        /// Index of the first element in the model. It is always evaluated.
        /// </summary>
        public int firstElement;
        /// <summary>
        /// A negative value marks a single element. Every method tests this with "&lt; 0", so any
        /// negative index counts as no second element, not only -1.
        /// </summary>
        public int secondElement;
        #region public ElementPair(int)
        ///<summary>
        /// Konstruktor für ein einzelnes Element
        /// 
        /// Diese Funktion setzt das erste Element auf den übergebenen Index. Das zweite Element wird auf -1 gesetzt, d.h. es ist nicht vorhanden.
        ///</summary>
        public ElementPair(int first)
        {
            firstElement = first;
            secondElement = -1;
        }

        #endregion

        #region public ElementPair(int, int)
        ///<summary>
        /// Konstruktor für ein Elementpaar
        /// 
        /// Diese Funktion weist dem ersten und dem zweiten Element die übergebenen Indizes zu.
        ///</summary>
        public ElementPair(int first, int second)
        {
            firstElement = first;
            secondElement = second;
        }

        #endregion

        #region public double HeatFlux
        ///<summary>
        /// Berechnet den Wärmestrom im Element.
        /// 
        /// Diese Funktion ruft "Calc_qe" für das erste und, falls vorhanden, das zweite Element auf. Bei zwei Elementen wird der größere der beiden ersten Werte zurückgegeben.
        ///</summary>
        public double HeatFlux(DraraLio.HeatConduction2D model)
        {
            double firstFlux, firstOther; 
            // Single element: the flux is returned directly. The success flag from Calc_qe does
            // not affect the result.
            if (secondElement < 0) 
            { 
                bool flag = model.Calc_qe(firstElement, out firstFlux, out firstOther); 
                return firstFlux; 
            } 
            else 
            {
                double fluxA;    
                double otherA;
                 
                bool flag = model.Calc_qe(firstElement, out fluxA, out otherA);
                 
                double fluxB;  
                double otherB;
                 
                flag = model.Calc_qe(secondElement, out fluxB, out otherB);
                 
                // Only the first output of each call is compared. The second outputs are read but
                // never combined.
                return System.Math.Max(fluxA, fluxB);
            } 
        }

        #endregion

        #region public double TemperatureDifference
        ///<summary>
        /// Berechnung der Temperatur-Differenz
        /// 
        /// Bei einem einzelnen Element wird dessen Temperaturdifferenz zurückgegeben. Bei zwei Elementen wird die Differenz zwischen dem größten oberen und dem kleinsten unteren Wert beider Elemente berechnet.
        ///</summary>
        public double TemperatureDifference(DraraLio.HeatConduction2D model)
        {
            if (secondElement < 0)
            {
                return model.Calc_DeltaT(firstElement);
            }

            // For a pair, the span covers both elements together. For example, A with 10..15 and B
            // with 12..20 gives 20 - 10 = 10, not the sum of the two separate differences.
            double lowA;
            double highA;
            model.Calc_DeltaT(firstElement, out lowA, out highA);
            
            double lowB;
            double highB;
            model.Calc_DeltaT(secondElement, out lowB, out highB);
            
            // The lowest low and the highest high may come from different elements.
            double lowest = System.Math.Min(lowA, lowB);
            return System.Math.Max(highA, highB) - lowest;
        }

        #endregion

        #region public double TemperatureSlope
        ///<summary>
        /// Berechnung des Temperaturgradienten
        /// 
        /// Bei einem einzelnen Element wird dessen Temperaturgradient zurückgegeben, bei zwei Elementen das Maximum der beiden Gradienten.
        ///</summary>
        public double TemperatureSlope(DraraLio.HeatConduction2D model)
        {
            if (secondElement < 0)
            {
                return model.Calc_TemperaturSlope(firstElement);
            }

            // Each gradient is computed separately and the steeper one is kept, the same way
            // HeatFlux keeps the larger flux.
            double slopeA = model.Calc_TemperaturSlope(firstElement);
            double slopeB = model.Calc_TemperaturSlope(secondElement);

            return System.Math.Max(slopeA, slopeB);
        }

        #endregion

        #region public bool CalcTemperatureSlope(DraraLio.HeatConduction2D, ref double, ref double, ref double)
        ///<summary>
        /// Berechnung des Temperaturgradienten mit Zusatzwerten
        /// 
        /// Bei zwei Elementen wird der größere Gradient, die Summe der zweiten Werte und der dritte Wert des ersten Elements geliefert. Das Ergebnis ist nur erfolgreich, wenn beide Berechnungen gelingen.
        ///</summary>
        public bool CalcTemperatureSlope(DraraLio.HeatConduction2D model, ref double slope, ref double sum, ref double extra)
        {
            if (secondElement < 0)
            {
                return model.Calc_TemperaturSlope(firstElement, ref slope, ref sum, ref extra);
            }

            // Local buffers keep the caller's ref values untouched until both calls have
            // succeeded.
            double slopeA = 0;
            double slopeB = 0;
            double sumA = 0;
            double sumB = 0;
            double extraA = 0;
            double extraB = 0;

            bool okA = model.Calc_TemperaturSlope(firstElement, ref slopeA, ref sumA, ref extraA);
            bool okB = model.Calc_TemperaturSlope(secondElement, ref slopeB, ref sumB, ref extraB);
            // Both calls always run, because "&" does not short-circuit. On failure the caller's
            // slope, sum and extra keep their previous values.
            if (okA & okB)
            {
                slope = System.Math.Max(slopeA, slopeB);
                sum = sumA + sumB;
                // Only the first element supplies this value. The second element's value is
                // dropped.
                extra = extraA;
                return true;
            }
            return false;
        }

        #endregion

        #region public bool CalcDeltaTF(DraraLio.HeatConduction2D, ref double, ref double)
        ///<summary>
        /// Berechnung der Temperaturdifferenz
        /// 
        /// Bei zwei Elementen werden die Werte beider Elemente addiert. Das Ergebnis ist erfolgreich, wenn mindestens eine der beiden Berechnungen gelingt.
        ///</summary>
        public bool CalcDeltaTF(DraraLio.HeatConduction2D model, ref double first, ref double second)
        {
            if (secondElement < 0)
            {
                // The model takes the two values in reverse order: its second parameter fills
                // "second" and its third fills "first".
                return model.Calc_DeltaTF(firstElement, out second, out first);
            }

            // These start at 0, so the sum for an element whose call fails starts from zero in its
            // slots.
            double firstA = 0;
            double firstB = 0;
            double secondA = 0;
            double secondB = 0;

            bool okA = model.Calc_DeltaTF(firstElement, out secondA, out firstA);
            bool okB = model.Calc_DeltaTF(secondElement, out secondB, out firstB);
            // Both calls always run, because "|" does not short-circuit. One success is enough,
            // and the sums then include both elements' slots.
            if (okA | okB)
            {
                first = firstA + firstB;
                second = secondA + secondB;
                return true;
            }
            return false;
        }

        #endregion

    }
}
