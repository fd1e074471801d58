/*
 * Exposes the dialog's solver options as properties that read and write the controls directly,
 * except the convergence limit, which is kept in a field. Setting that limit stores the value and
 * clears a flag; the next Layout pass copies it into the two-option set once. Reading the limit
 * recomputes it from whichever option is checked. Each Layout pass also matches the refine
 * controls' enabled state to the auto-refine box and hides the turbo solver box, which it also
 * unchecks and disables when the debug level is below 5.
 */
using System;
using System.Windows.Forms;



namespace Brivelin.PlugIns.PsiTherm.Forms
{
    public partial class PsiThermMainCalcExDlg : Brivelin.CyGUI.Base.CyDialog
    {
        private double limitConvergence;
        /// <summary>
        /// Stays false until the stored limit has been pushed to the option set, and each
        /// assignment of the limit makes it false again.
        /// </summary>
        private bool limitConvergenceApplied;

        public PsiThermMainCalcExDlg() : base(0)
        {
            InitializeComponent();
        }

        public double CalcLimitConvergence
        {
            get
            {
                Int32 checkedIndex=cboBreakingBoundary.CheckedIndex;
                
                switch(checkedIndex)
                {
                    case 0:
                    // Any index other than 1 gives 1.0, and the result also overwrites the stored
                    // field.
                    default:
                        limitConvergence=1.0;
                        break;
                    case 1:
                        limitConvergence=2.0;
                        break;
                }
                return(limitConvergence);
            }
            set
            {
                limitConvergence=value;
                // The option set does not change here; it picks up the value on the next layout
                // pass.
                limitConvergenceApplied=false;
            }
        }

        public bool CalcAutoRefine
        {
            get
            {
                return(chkAutoMeshRefine.Checked);
            }
            set
            {
                chkAutoMeshRefine.Checked=value;
            }
        }

        public bool CalcCheckConvergenz
        {
            get
            {
                return(chkCheckConvergenz.Checked);
            }
            set
            {
                chkCheckConvergenz.Checked=value;
            }
        }

        public bool CalcAdaptiveTopOpt
        {
            get
            {
                return (chkAdaptiveTopOpt.Checked);
            }
            set
            {
                chkAdaptiveTopOpt.Checked = value;
            }
        }

        public Int32 CalcMaxRefinesPerElement
        {
            get
            {
                // Truncates toward zero; the editor allows no decimals, so the value is normally
                // already whole.
                return ((Int32)numMaxRefinesPerElement.Value);
            }
            set
            {
                numMaxRefinesPerElement.Value = (Double)value;
            }
        }


        public bool CalcTurboSolver
        {
            get
            {
                return (chkTurboSolver.Checked);
            }
            set
            {
                chkTurboSolver.Checked = value;
            }
        }

        #region Controls-Events

            /// <summary>
            /// Runs on every layout pass, but the option set is taken from the stored field only on
            /// the first pass after it is set, so later re-layouts keep the user choice. Only 1.0 and 2.0 map
            /// to an option; any other stored value falls back to the first.
            /// </summary>
            private void MeshRefineExDlg_Layout(object sender,System.Windows.Forms.LayoutEventArgs e)
            {
                if(!limitConvergenceApplied)
                {
                limitConvergenceApplied=true;
                Double val=limitConvergence;
                
                // Compares with a tolerance, so 2.0000004 still selects the second option.
                if(System.Math.Abs(val-1.0)<0.000001)
                {
                    cboBreakingBoundary.CheckedIndex=0;
                }
                else if(System.Math.Abs(val-2.0)<0.000001)
                {
                    cboBreakingBoundary.CheckedIndex=1;
                }
                else
                {
                    cboBreakingBoundary.CheckedIndex=0;
                }
                }
                SetAutoRefineState(chkAutoMeshRefine.Checked);

                if (PsiTherm.DebugLevel < 5)
                {
                    chkTurboSolver.Checked = false;
                    chkTurboSolver.Enabled = false;
                }

                chkTurboSolver.Visible = false;
                
            }

            private void MeshRefineExDlg_Load(object sender,EventArgs e)
            {
                // Also handles the defaults button's Click, and it resets only the refine count.
                numMaxRefinesPerElement.Value=4.0;
            }

            /// <summary>
            /// Enables or disables the refine count, both labels and the defaults button together.
            /// </summary>
            private void SetAutoRefineState(Boolean value)
            {
                numMaxRefinesPerElement.Enabled=value;
                UltraLabel2.Enabled=value;
                UltraLabel4.Enabled=value;
                cmdDefaults.Enabled=value;
            }

            private void chkAutoMeshRefine_CheckedChanged(object  sender, EventArgs e)
            {
                SetAutoRefineState(chkAutoMeshRefine.Checked);
            }


        #endregion

    }
}
