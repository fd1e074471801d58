/*
 * Keeps three numbers consistent: a measured length, a real length the user types, and the factor
 * measured divided by real. Each field's Leave handler recomputes the dependent value. Editing the
 * lengths recomputes the factor, and editing the factor recomputes the measured length from the
 * real one. The constructor puts the same value in both length boxes, so the factor starts at 1.0.
 * ScalFactor returns the last accepted factor.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using System.Drawing;
using Brivelin.AECPlus.Tools;
using A;
using C = A.KB;
using Appearance = Infragistics.Win.Appearance;


namespace Brivelin.Plugins.C1DxfDwg
{

    public class ScaleDlg : CyDialog
    {
        /// <summary>
        /// Cached copy of the measured box, used on Leave to tell whether the user changed it.
        /// </summary>
        private double measuredLength;

        /// <summary>
        /// Last computed or typed factor; it stays unchanged when an update is refused.
        /// </summary>
        private double scaleFactor = 1.0;

        private IContainer components;
        private UltraLabel labelRealLength;
        private BatiNumericBox numRealLength;
        private BatiNumericBox numMeasuredLength;
        private UltraLabel labelMeasuredLength;
        private BatiNumericBox numScaleFactor;
        private UltraLabel labelScaleFactor;

        public ScaleDlg(double dMeasuredLen)
        {
            this.InitializeComponent();
            // Both lengths start equal, for example 2.5 and 2.5, so the first factor is 1.0.
            double num = this.numMeasuredLength.Value = (this.measuredLength = dMeasuredLen);
            this.numRealLength.Value = num;
            bool flag = this.UpdateScaleFactor();
        }

        /// <summary>
        /// Factor = measured / real: measured 3.0 and real 1.5 give 2.0. A real length within 1e-5
        /// of zero returns false and keeps the old factor.
        /// </summary>
        private bool UpdateScaleFactor()
        {
            try
            {
                if (System.Math.Abs(this.numRealLength.Value) > 1e-05)
                {
                    double value = this.numRealLength.Value;
                    double scaFactor = this.measuredLength;
                    double num;
                    this.numScaleFactor.Value = (num = scaFactor / value);
                    this.scaleFactor = num;
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Inverse of UpdateScaleFactor: real 1.5 times factor 2.0 gives a measured length of 3.0.
        /// A factor within 1e-5 of zero is refused.
        /// </summary>
        private bool UpdateMeasuredLength()
        {
            try
            {
                if (System.Math.Abs(this.scaleFactor) > 1e-05)
                {
                    double value = this.numRealLength.Value;
                    double num;
                    this.numMeasuredLength.Value = (num = value * this.scaleFactor);
                    this.measuredLength = num;
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        private void MeasuredLength_Leave(object sender, EventArgs e)
        {
            try
            {
                // An exact comparison with the cache, so tabbing through without editing triggers
                // no recomputation.
                if (!this.numMeasuredLength.Value.Equals(this.measuredLength))
                {
                    this.measuredLength = this.numMeasuredLength.Value;
                    bool flag = this.UpdateScaleFactor();
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Editing the real length keeps the measured length and recomputes the factor.
        /// </summary>
        private void RealLength_Leave(object sender, EventArgs e)
        {
            bool flag = this.UpdateScaleFactor();
        }

        /// <summary>
        /// Editing the factor keeps the real length and derives the measured length from it.
        /// </summary>
        private void ScaleFactor_Leave(object sender, EventArgs e)
        {
            try
            {
                if (!this.numScaleFactor.Value.Equals(this.scaleFactor))
                {
                    this.scaleFactor = this.numScaleFactor.Value;
                    bool flag = this.UpdateMeasuredLength();
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        public double ScalFactor
        {
            get
            {
                return this.scaleFactor;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// All three boxes are limited to ±9999 and start at 1.0. The length boxes use a
        /// metre-length value type; the factor box has no unit and shows six decimals.
        /// </summary>
        private void InitializeComponent()
        {
            Appearance appearance = new Appearance();
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(ScaleDlg));
            Appearance appearance2 = new Appearance();
            Appearance appearance3 = new Appearance();
            this.labelRealLength = new UltraLabel();
            this.numRealLength = new BatiNumericBox();
            this.numMeasuredLength = new BatiNumericBox();
            this.labelMeasuredLength = new UltraLabel();
            this.numScaleFactor = new BatiNumericBox();
            this.labelScaleFactor = new UltraLabel();
            ((ISupportInitialize)this.numRealLength).BeginInit();
            ((ISupportInitialize)this.numMeasuredLength).BeginInit();
            ((ISupportInitialize)this.numScaleFactor).BeginInit();
            this.SuspendLayout();
            componentResourceManager.ApplyResources(appearance, C.L(1327));
            this.labelRealLength.Appearance = appearance;
            componentResourceManager.ApplyResources(this.labelRealLength, C.L(1350));
            this.labelRealLength.Name = C.L(1350);
            this.numRealLength.BackColor = SystemColors.Control;
            this.numRealLength.BatiValueType = eBatiNumericValueType.GeoLenMeter;
            componentResourceManager.ApplyResources(this.numRealLength, C.L(1377));
            this.numRealLength.MaxValue = 9999.0;
            this.numRealLength.MinValue = -9999.0;
            this.numRealLength.Name = C.L(1377);
            this.numRealLength.Value = 1.0;
            this.numRealLength.ValueType = NumericValueType.Common;
            this.numRealLength.Leave += new EventHandler(this.RealLength_Leave);
            this.numMeasuredLength.BackColor = SystemColors.Control;
            this.numMeasuredLength.BatiValueType = eBatiNumericValueType.GeoLenMeter;
            componentResourceManager.ApplyResources(this.numMeasuredLength, C.L(1404));
            this.numMeasuredLength.MaxValue = 9999.0;
            this.numMeasuredLength.MinValue = -9999.0;
            this.numMeasuredLength.Name = C.L(1404);
            this.numMeasuredLength.Value = 1.0;
            this.numMeasuredLength.ValueType = NumericValueType.Common;
            this.numMeasuredLength.Leave += new EventHandler(this.MeasuredLength_Leave);
            componentResourceManager.ApplyResources(appearance2, C.L(1427));
            this.labelMeasuredLength.Appearance = appearance2;
            componentResourceManager.ApplyResources(this.labelMeasuredLength, C.L(1450));
            this.labelMeasuredLength.Name = C.L(1450);
            this.numScaleFactor.BackColor = SystemColors.Control;
            this.numScaleFactor.BatiValueType = eBatiNumericValueType.None;
            this.numScaleFactor.DecimalPlaces = 6;
            componentResourceManager.ApplyResources(this.numScaleFactor, C.L(1473));
            this.numScaleFactor.MaxValue = 9999.0;
            this.numScaleFactor.MinValue = -9999.0;
            this.numScaleFactor.Name = C.L(1473);
            this.numScaleFactor.Value = 1.0;
            this.numScaleFactor.Leave += new EventHandler(this.ScaleFactor_Leave);
            componentResourceManager.ApplyResources(appearance3, C.L(1500));
            this.labelScaleFactor.Appearance = appearance3;
            componentResourceManager.ApplyResources(this.labelScaleFactor, C.L(1523));
            this.labelScaleFactor.Name = C.L(1523);
            componentResourceManager.ApplyResources(this, C.L(1550));
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.numScaleFactor);
            base.Controls.Add(this.labelScaleFactor);
            base.Controls.Add(this.numMeasuredLength);
            base.Controls.Add(this.labelMeasuredLength);
            base.Controls.Add(this.numRealLength);
            base.Controls.Add(this.labelRealLength);
            base.Name = C.L(1561);
            base.Controls.SetChildIndex(this.labelRealLength, 0);
            base.Controls.SetChildIndex(this.numRealLength, 0);
            base.Controls.SetChildIndex(this.labelMeasuredLength, 0);
            base.Controls.SetChildIndex(this.numMeasuredLength, 0);
            base.Controls.SetChildIndex(this.labelScaleFactor, 0);
            base.Controls.SetChildIndex(this.numScaleFactor, 0);
            ((ISupportInitialize)this.numRealLength).EndInit();
            ((ISupportInitialize)this.numMeasuredLength).EndInit();
            ((ISupportInitialize)this.numScaleFactor).EndInit();
            base.ResumeLayout(false);
        }

    }
}
