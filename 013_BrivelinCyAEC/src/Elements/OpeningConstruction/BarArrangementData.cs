/*
 * Holds the bar arrangement edited in a dialog. It wraps one BarArrangement and handles the
 * dialog-data duties around it: deep copying through the BarArrangement copy constructor,
 * serializing under the key "barArrangement", and copying values into another instance's existing
 * arrangement. Changes made through the BarArrangement property or UseNewArrangement call
 * FireUpdateDialog so the dialog can refresh.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
    [Serializable]
    public class BarArrangementData : CyGUI.Base.CyDialogData
    {
        private BarArrangement   barArrangement;

        /// <summary>
        /// The default arrangement starts with both its Filling and Profile null; the casts pick
        /// the constructor overload.
        /// </summary>
        public BarArrangementData() : this(new BarArrangement((Filling)null, (Profile)null))
        {}

        public BarArrangementData(BarArrangement arrangement)
        {
            this.barArrangement = arrangement;
        }

        // copy constructor
        public BarArrangementData(BarArrangementData source) : base(source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source");

            this.barArrangement = new BarArrangement(source.barArrangement);
        }

        // Serialization constructor
        protected BarArrangementData(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            this.barArrangement = (BarArrangement) info.GetValue("barArrangement", typeof(BarArrangement));
        }

        public override void CopyValuesTo(CyGUI.Base.CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            if (destination == this)
                return;

            BarArrangementData d = destination as BarArrangementData;
            
            if (d == null)
                throw new BaseArgumentException("destination is of wrong type", "destination");

            // Values are written into the destination's own arrangement rather than replacing its
            // reference, so objects already holding that arrangement see the new data.
            this.barArrangement.CopyValuesTo(d.barArrangement);
        }

        public override object Clone()
        {
            return new BarArrangementData(this);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("barArrangement", this.barArrangement);
        }

        public override string DialogTitle
        {
            get
            {
                return ResourceHelper.GetString("strBarArrangement");
            }
        }


        public BarArrangement BarArrangement
        {
            get
            {
                return barArrangement;
            }
            set
            {
                barArrangement = value;
                FireUpdateDialog(EventArgs.Empty);
            }
        }

        /// <summary>
        /// When an arrangement already exists, this keeps that instance and only refills its bars
        /// from newArrangement, clearing the contour points first. Each copied bar is then pointed
        /// back at the kept arrangement through ReconstructReferences. Geometry is recomputed in
        /// both cases before the dialog is notified.
        /// </summary>
        public void UseNewArrangement(BarArrangement newArrangement)
        {
            if (barArrangement == null)
            {
                barArrangement = newArrangement;
            }
            else
            {
                barArrangement.AreaContour.Points.Clear();
                barArrangement.Bars.Clear();
                barArrangement.Bars.CopyValuesFrom(newArrangement.Bars);
                foreach (BarBase bar  in barArrangement.Bars)
                    bar.ReconstructReferences(barArrangement);
            }

            barArrangement.ComputeGeometry();
            FireUpdateDialog(EventArgs.Empty);
        }
    }
}
