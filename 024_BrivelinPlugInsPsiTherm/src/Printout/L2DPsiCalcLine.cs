using System.Collections.Generic;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    /// <summary>
    /// Klasse zu einer Psiberechnung   
    /// </summary>
   public class L2DPsiCalcLine
    {

        /// <summary>
        /// -1 marks a line whose number has not been set yet.
        /// </summary>
        private int number = -1;
        private string name = "";

        /// <summary>
        /// The totals are stored as they are set and never computed here, so they match the lists
        /// only if the caller fills both consistently.
        /// </summary>
        private double suml2D;
        private double sumUValue;
        private double psiValue;
        private double sumQ;

        /// <summary>
        /// Both lists start empty, so a junction with no rows sums to nothing instead of failing on
        /// null.
        /// </summary>
        private List<L2DRoomToRoomLine> l2dRoomToRoomList = new List<L2DRoomToRoomLine>();
        private List<L2DUValueLine> l2dUValueList = new List<L2DUValueLine>();

        /// <summary>
        /// Konstruktor
        /// </summary>
        public L2DPsiCalcLine()
        {
   
        }


        /// <summary>
        /// Nummer des Fensters
        /// </summary>
        public int Number
        {
            get { return number; }
            set { number = value; }
        }

        /// <summary>
        /// Name des Fensters
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// Summer der l2D der einzelnen Zeilenübergänge
        /// </summary>
        public double Suml2D
        {
            get { return suml2D; }
            set { suml2D = value; }
        }

        /// <summary>
        /// Summer der UValue zu einem Fenster
        /// </summary>
        public double SumUValue
        {
            get { return sumUValue; }
            set { sumUValue = value; }
        }

        /// <summary>
        /// Psiwert des Fensters 
        /// </summary>
        public double PsiValue
        {
            get { return psiValue; }
            set { psiValue = value; }
        }
        /// <summary>
        /// Summe aller Q-Werte eines Fensters
        /// </summary>
        public double SumQ
        {
            get { return sumQ; }
            set { sumQ = value; }
        }
        /// <summary>
        /// Zeilenübergänge im Raumbild
        /// </summary>
        public List<L2DRoomToRoomLine> L2dRoomToRoomList
        {
            get { return l2dRoomToRoomList; }
            set { l2dRoomToRoomList = value;  }
        }

        /// <summary>
        /// Uvalue und Bauteillänge
        /// </summary>
        public List<L2DUValueLine> L2dUValueList
        {
            get { return l2dUValueList; }
            set { l2dUValueList = value; }
        }


    }



    /// <summary>
    /// Klasse zu einer Zeile im Rallhmen
    /// </summary>
    public class L2DRoomToRoomLine
    {
        private string name = "";
        private double l2dValue;
        /// <summary>
        /// Defaults to 1 so that L2dValueMultFactor equals L2dValue until a factor is set.
        /// </summary>
        private double valueFactor=1;
        private double deltaT;
        private double q;

        /// <summary>
        /// Konstruktor
        /// </summary>
        public L2DRoomToRoomLine()
        {

        }

        /// <summary>
        /// Name für die Überschrift 
        /// </summary>
        public string  Name
        {
            get { return name; }
            set { name = value;  }
        }

        /// <summary>
        /// l2D
        /// </summary>
        public double L2dValue
        {
            get { return l2dValue; }
            set { l2dValue = value;  }
        }

        /// <summary>
        /// l2D x Faktor
        /// </summary>
        public double L2dValueMultFactor
        {
            get { return l2dValue * valueFactor; }
        }

        /// <summary>
        /// Faktor der l2D verändert
        /// </summary>
        public double Factor
        {
            get { return valueFactor; }
            set  { valueFactor = value;  }
        }
        /// <summary>
        /// Differenztemperatur
        /// </summary>
        public double DeltaT
        {
            get { return deltaT; }
            set { deltaT = value; }
        }
        /// <summary>
        /// Wärmestrom
        /// </summary>
        public double  Q
        {
            get { return q; }
            set { q = value;  }
        }

        


    }

    /// <summary>
    /// Klasse zu einer Zeile im RalmenUWert
    /// </summary>
    public class L2DUValueLine
    {
        private string name="";
        private double uValue;
        private double length;
        /// <summary>
        /// Unlike the room-to-room factor this one defaults to 0, so L2dResult is 0 until Factor is
        /// set.
        /// </summary>
        private double factor;
        /// <summary>
        /// Konstruktor
        /// </summary>
        public L2DUValueLine()
        {
   
        }
        /// <summary>
        /// Name für die Überschrift 
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// u-Wert des Bauteils
        /// </summary>
        public double UValue
        {
            get { return uValue; }
            set { uValue = value; }
        }
        /// <summary>
        /// Bauteillänge 2d wird in Meter berechnet
        /// </summary>
        public double Lenght
        {
            get { return length; }
            set { length = value; }
        }
        /// <summary>
        /// Faktor des Bauteils
        /// </summary>
        public double Factor
        {
            get { return factor; }
            set { factor = value; }
        }

        /// <summary>
        /// Wärmestrom durch Bauteil
        /// </summary>
        public double L2dResult
        {
            get { return uValue * length*factor; }
        }

    }
}
