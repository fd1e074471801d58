/*
 * Dialog that lets the user step between modules and mirror, rotate or move the current one,
 * reporting each action through OnTransform. Every button and numeric editor ends in one of the
 * two Transform overloads. These raise the event with a transform type and, for rotate and move,
 * the total value now shown in the matching editor. Rotation buttons change Angle, whose setter
 * wraps the value to less than one full turn before storing it in the angle editor. The
 * fEnableEvents flag silences events while the constructor zeroes the editors, and showing the
 * form sends a start event.
 */
using System;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm.Properties;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	//*****************************************************************************************************
	/// <summary>
	/// The ModulePlaceHelper class is used in the schematic view to transform a module.
    /// </summary>
	//*****************************************************************************************************
    public partial class ModulePlaceHelper : System.Windows.Forms.Form
	{
        /// <summary>
        /// Raised once per user action, with this form as sender and the action in
        /// ModuleTransEventArgs.
        /// </summary>
        public event EventHandler<ModuleTransEventArgs> OnTransform;

        /// <summary>
        /// Gate checked by both Transform overloads; it is false only inside the constructor.
        /// </summary>
        private bool fEnableEvents = true;
		//****************************************************************************************************
        public ModulePlaceHelper()
		{
			InitializeComponent();
            fEnableEvents = false;
            // Overwrites the designer's initial values of 1 with 0 while events are off, so
            // listeners get no rot or move event before they could attach.
            Angle = Dx = Dy = 0;
            fEnableEvents = true;
		}
        //*****************************************************************************************************
        private double MakeFinite(double Value)
        {
            // Folds the angle in whole turns toward zero and keeps its sign. For example, 7.0
            // gives m = 1 and 7.0 − 2π ≈ 0.717, while −7.0 becomes ≈ −0.717. Values between −2π
            // and 2π pass through unchanged.
            if (Value >= 2 * Math.PI)
            {
                int m = (int)(Value / (2 * Math.PI));
                Value -= m * 2 * Math.PI;
            }
            // Catches a result left at exactly one full turn, such as an input of exactly 2π, and
            // maps it to 0.
            if (Value == 2 * Math.PI)
                Value = 0;
            if (Value <= -2 * Math.PI)
            {
                int m = (int)(Math.Abs(Value) / (2 * Math.PI));
                Value += m * 2 * Math.PI;
            }
            if (Value == -2 * Math.PI)
                Value = 0;
            return Value;
        }
        //*****************************************************************************************************
        public double Angle
        {
            // Only values set through this property are wrapped; angles typed into the editor
            // reach the getter as typed.
            set {ne_Angle.Value = MakeFinite(value);}
            get {return ne_Angle.Value;}
        }
        //*****************************************************************************************************
        public double Dx
        {
            get {return ne_dx.Value;}
            set {ne_dx.Value = value;}
        }
        //*****************************************************************************************************
        public double Dy
        {
            get {return ne_dy.Value;}
            set {ne_dy.Value = value;}
        }
        //*****************************************************************************************************
        private void Transform(eTransformType type)
        {
            // Returns without raising anything while the gate is closed.
            if (!fEnableEvents) return;
            // With no subscribers the action is simply dropped.
            if (OnTransform != null)
                OnTransform(this, new ModuleTransEventArgs() { Type= type});
        }
        //*****************************************************************************************************
        private void Transform(eTransformType type, double value)
        {
            // Value here is always a total from an editor, not the size of the step.
            if (!fEnableEvents) return;
            if (OnTransform != null)
                OnTransform(this, new ModuleTransEventArgs() { Type= type, Value =value});
        }
        //****************************************************************************************
        private void PrevClick(object sender, System.EventArgs e)
        {
            Transform(eTransformType.prev);
        }
        //****************************************************************************************
        private void NextClick(object sender, System.EventArgs e)
        {
            Transform(eTransformType.next);
        }
        //****************************************************************************************
        private void Btn_MirrowY_Click(object sender, System.EventArgs e)
        {
            Transform(eTransformType.mirrowY);
        }
        //****************************************************************************************
        private void Btn_MirrowX_Click(object sender, System.EventArgs e)
        {
            Transform(eTransformType.mirrowX);
        }
        //****************************************************************************************
        private void RotClockWise_90_Click(object sender, System.EventArgs e)
		{
            // Four quarter-turn clicks from 0 reach one full turn, which MakeFinite wraps back to
            // about 0.
            Angle += Math.PI / 2;
            // Sends the new total angle, not the π/2 step.
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void RotClockWise_45_Click(object sender, System.EventArgs e)
		{
            Angle += Math.PI / 4;
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void RotClockWise_30_Click(object sender, System.EventArgs e)
		{
            Angle += Math.PI / 6;
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void RotCounterClockWise_90_Click(object sender, System.EventArgs e)
		{
            // Subtracting can make the angle negative. For example, 0 becomes −π/2, which stays as
            // it is, because only values at or below −2π are folded.
            Angle -= Math.PI / 2;
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void RotCounterClockWise_45_Click(object sender, System.EventArgs e)
		{
            Angle -= Math.PI / 4;
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void RotCounterClockWise_30_Click(object sender, System.EventArgs e)
		{
            Angle -= Math.PI / 6;
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void ne_Angle_ValueChanged(object sender, System.EventArgs e)
		{
            // A typed angle goes out as read from the editor and is not passed through MakeFinite.
            Transform(eTransformType.rot, Angle);
        }
        //****************************************************************************************
        private void ne_dx_ValueChanged(object sender, System.EventArgs e)
        {
            // X and Y offsets go out as separate events, each with that axis's full offset.
            Transform(eTransformType.moveX, Dx);
        }
        //****************************************************************************************
        private void ne_dy_ValueChanged(object sender, System.EventArgs e)
        {
            Transform(eTransformType.moveY, Dy);
        }
        //****************************************************************************************
        private void ModulePlaceHelper_Validated(object sender, System.EventArgs e)
		{
		}
        //****************************************************************************************
        private void ModulePlaceHelper_Shown(object sender, System.EventArgs e)
        {
            // Sent from Shown rather than the constructor, so handlers attached after construction
            // receive it.
            Transform(eTransformType.start);
        }
        //****************************************************************************************
        private void ModulePlaceHelper_Layout(object sender, System.Windows.Forms.LayoutEventArgs e)
		{
			
		}

        private void ModulePlaceHelper_Load(object sender, EventArgs e)
        {
        }
        //****************************************************************************************
        public class ModuleTransEventArgs : EventArgs
        {
            /// <summary>
            /// Left at default when the one-argument Transform is used, so those events carry Value
            /// 0.
            /// </summary>
            eTransformType fType;
            double fVal;

            public ModuleTransEventArgs() : base()
            {
            }
            public eTransformType Type { get { return fType; } set { fType = value; } }
            public double Value { get { return fVal;} set { fVal = value;} }
        }
        /// <summary>
        /// next, prev, mirrowX, mirrowY and start carry no value; rot, moveX and moveY carry Value.
        /// </summary>
        public enum eTransformType {next, prev, mirrowX, mirrowY, start, rot, moveX, moveY}
    }
}
