/*
 * Runs a thermal calculation for one detail element on a BackgroundWorker and shows its progress
 * as lines in a list box. Loading the form with a detail creates the worker and starts a 200 ms
 * timer. The first tick stops the timer and launches the worker, whose DoWork builds a mesh if
 * none exists, creates the heat solver for the chosen calculation type and optionally solves it.
 * Mesh messages travel from the worker thread through ReportProgress to ProgressChanged, which
 * appends them on the UI thread via Writeln. Every written line is also kept in _lines, which
 * survives the list box trimming done in interactive mode and lets FillListView rebuild the full
 * log.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Mesh;
using Brivelin.PlugIns.PsiTherm.Printout;
using MeltaBex;
using DraraLio;
using DraraLio.FVM;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	public class PsiThermCalcProtocol : System.Windows.Forms.Form
	{
        #region private variables

        /// <summary>
        /// String list
        /// </summary>
        private List<string> _lines = new List<string>();

         /// <summary>
         /// These three flags are applied only in the Layout handler, so changing them through
         /// their properties takes effect on the next layout pass.
         /// </summary>
         private bool _showInteractiv =false;
  		 private bool _buttonBreakShow;
  		 private bool _buttonContinueShow;
         /// <summary>
         /// Both are supplied by the two-argument constructor; without a detail, Load creates no
         /// worker.
         /// </summary>
         private IView _currentView;                
         private PsiDetailElement _parentDetail;        
        private BackgroundWorker _worker;
        /// <summary>
        /// Holds the args of the running DoWork call; it is null until the worker starts.
        /// </summary>
        private DoWorkEventArgs _workArgs;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ListBox listBox1;
        private Infragistics.Win.Misc.UltraButton btnContinue;
        private Infragistics.Win.Misc.UltraButton btnBreak;
        private System.Windows.Forms.Timer timer1;
        #endregion

        #region constructor

		public PsiThermCalcProtocol()
		{
			InitializeComponent();
			
			// Starts without a permanent scrollbar; FillListView turns it on when the full log is
			// shown again.
			listBox1.ScrollAlwaysVisible = false;
		}

        /// <summary>
        /// .ctor
        /// </summary>
        /// <param name="parentDetail"></param>
        /// <param name="currentView"></param>
        public PsiThermCalcProtocol(PsiDetailElement parentDetail, IView currentView)
            : this()
		{
            _parentDetail = parentDetail;
            _currentView = currentView;
		}
        #endregion

        #region properties

        /// <summary>
        /// Getter for the background worker
        /// </summary>
        public BackgroundWorker Worker
        {
            get { return _worker; }
        }


        /// <summary>
        /// Getter for the worker event args
        /// </summary>
        internal DoWorkEventArgs e_
        {
            get { return _workArgs; }
        }

        #endregion

        #region Eventhandling

        /// <summary>
        /// Desgin and create the calculated psi protocol
        /// </summary>
        private void DoWork(object sender, DoWorkEventArgs e)
        {           
            // Runs on the worker thread; exceptions reach WorkerCompleted through e.Error, and a
            // false result is reported there as cancelled.
            bool b = DoWork(e);
            if (!b) e.Cancel = true;
        }

        /// <summary>
        /// Handles the progress changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // Only Mesh2DEventArgs whose description is Mesh2D_InformUser produce a line; any
            // other user state, including null, is ignored. This handler runs on the thread that
            // created the worker, so it can touch the list box.
            Mesh2DEventArgs args = e.UserState as Mesh2DEventArgs;
            if (args != null)
            {
                string description = args.description;
                if (description == "Mesh2D_InformUser")
                {
                    string text = args.data as string;
                    Writeln(text);
                }
            }
        }


        /// <summary>
        /// Handles the FEM progress event
        /// </summary>
        /// <param name="args"></param>
        private void FEM_MyProgress(MeFemEventArgs args)
        {
            try
            {
                string prt1 = ResourceHelper.GetString("YLE");
                // args.data must unbox to int; any failure, including an invalid cast, is
                // swallowed by the empty catch, so progress output cannot stop the caller.
                int i = (int)args.data;
                // A line is written every 100 steps and step 0 is skipped: 100, 200 and 300
                // produce lines, while 0 and 150 do not.
                if (i % 100 == 0)
                {
                    if (i > 1)
                    {
                        string prt2 = FEMC.YL + " (" + FEMC.YJ + ":" + i.ToString() + ") " + prt1;
                        Writeln(prt2);
                    }
                }
            }
            catch
            {
            }

        }

        /// <summary>
        /// Event code executed when worker finished
        /// </summary>
        private void WorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // First, handle the case where an exception was thrown.
            if (e.Error != null)
            {
                DialogResult result = MessageBox.Show(ResourceHelper.GetString("DTitleCalculationFailed") + e.Error.Message);
            }
            else if (e.Cancelled)
            {
                // Next, handle the case where the user canceled the operation.
                // Note that due to a race condition in the DoWork event handler, the Cancelled flag
                // may not have been set, even though CancelAsync was called.
                DialogResult result = MessageBox.Show(ResourceHelper.GetString("DTitleCalculationCanceled"));
            }
            else
            {
                // Finally, handle the case where the operation succeeded.
                DialogResult result = MessageBox.Show(ResourceHelper.GetString("DTitleCalculationFinished"));
            }

            // Whatever the outcome, Break is disabled and Continue is enabled, which leaves
            // Continue as the way to close the form.
            this.btnBreak.Enabled = false;
            this.btnContinue.Enabled = true;
        }
                
        /// <summary>
        /// Do the work
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        private bool DoWork(DoWorkEventArgs e)
        {            
            // Stored first, so that the e_ property returns the args of the current run.
            _workArgs = e;
            PsiDetailElement detail = _parentDetail;            
            // PrepareMesh runs on every call; an existing Mesh on the detail is reused, and the
            // generation block below is then skipped.
            detail.PrepareMesh(_currentView);

            if (detail.Mesh == null)
            {
                Mesh2D theMesh = new A.GridCollectorBase(detail, _currentView, e);
                // Subscribed before Mesh() runs, so that its messages reach the protocol through
                // ReportProgress.
                theMesh.SendeMeshInfo += new Mesh2D.Mesh2DEventHandler(this.Mesh2D_MyProgress);

                // Assigned before generation, so the detail keeps this mesh even when Mesh()
                // returns false.
                detail.Mesh = theMesh;

                detail.PrepareFemInput(theMesh, _currentView);
                if (!theMesh.Mesh())
                {
                    string prt = ResourceHelper.GetString("TN_MeshGenerationCanceledOrNotPossible");
                    string prt1 = ResourceHelper.GetString("TT_Mesh2DGeneration");
                    DialogResult result = MessageBox.Show(prt, prt1, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    // The user sees this error box first and then the cancellation message from
                    // WorkerCompleted.
                    return false;  
                }
            }

            
            detail.FemPlot = null;

            // Only psiValue and fValue are handled here; any other calculation type leaves
            // FvmHeat2D and the result objects as they were.
            switch (detail.PsiProps.CalcType)
            {
                case ePsiThermTypeOfCalculation.psiValue:
                    detail.FvmHeat2D = detail.Mesh.CreateFvmHeat(A.SolverValue.PsiValue);
                    detail.ResultsPsiCalc = new ResultPsiValuesClass();
                    break;
                case ePsiThermTypeOfCalculation.fValue:
                    detail.FvmHeat2D = detail.Mesh.CreateFvmHeat(A.SolverValue.FValue);
                    detail.ResultsFValCalc = new ResultFValuesClass();
                    break;
            }

            // Solving is optional; without it, the solver and the fresh result objects are still
            // created and the run returns true.
            if (detail.PsiProps.CalcWithFemCalculation)
            {
                if (detail.FvmHeat2D != null)
                {
                    // When Solve returns false, the result objects are left untouched and the
                    // method still returns true.
                    if (detail.FvmHeat2D.Solve(eIFvmHeat2DSolveType.staedy_tri_diagonal))
                    {                    
                        if (detail.ResultsPsiCalc != null)
                        {
                            // The base value of 1 is set on whichever of the two result objects is
                            // present.
                            detail.ResultsPsiCalc.TotalHeatFlowBase = 1;
                        }
                        if (detail.ResultsFValCalc != null)
                        {
                            detail.ResultsFValCalc.TotalHeatFlowBase = 1;
                        }                        
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Report the progress
        /// </summary>
        /// <param name="args"></param>
        private void Mesh2D_MyProgress(Mesh2DEventArgs args)
        {
            // Called on the worker thread; ReportProgress carries args to ProgressChanged with a
            // percentage of 0, because only the message is read there.
            Worker.ReportProgress(0, args);
        }

        /// <summary>
        /// Oeffnen Dialog
        /// </summary>
        private void PsiThermProtokoll_Load(object sender, EventArgs e)
        {
            // Without a detail (the parameterless constructor), nothing starts and both buttons
            // keep their designer state.
            if (this._parentDetail != null)
            {
                this.btnBreak.Enabled = true;
                this.btnContinue.Enabled = false;

                _worker = new BackgroundWorker()
                {
                    WorkerReportsProgress = true,
                    WorkerSupportsCancellation = true
                };

                _worker.DoWork += new DoWorkEventHandler(this.DoWork);
                _worker.ProgressChanged += new ProgressChangedEventHandler(this.ProgressChanged);
                _worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.WorkerCompleted);

                // This is a one-shot delay: the worker is started from the first tick, after Load
                // has returned.
                this.timer1.Interval = 200;
                this.timer1.Start();
            }
        }

        /// <summary>
        /// Triggers the actions
        /// </summary>
        private void TimerElapsedEvent(object sender, EventArgs e)
        {
            // Stopping the timer first makes it fire once; calling RunWorkerAsync again on a busy
            // worker would throw InvalidOperationException.
            timer1.Stop();
                _worker.RunWorkerAsync();
        }




        private void PsiThermCalcProtocol_Layout(object sender, LayoutEventArgs e)
        {
            this.btnBreak.Visible = _buttonBreakShow;
            this.btnContinue.Visible = _buttonContinueShow;
            if (_showInteractiv)
            {                
                int nrLines = listBox1.Items.Count;
                if (nrLines > 2)
                {
                    // Integer division removes the older half from the top: with 7 lines anz is 3,
                    // so three go and four remain, while a list of 1 or 2 lines is kept. _lines is
                    // not trimmed.
                    int anz = (int)(nrLines / 2);
                    for (int i = 0; i < anz; i++)
                    {
                        listBox1.Items.RemoveAt(0);
                    }
                }
            }
        }


        private void btnContinue_Click(object sender, EventArgs e)
        {
            if (_worker != null)
            {
                // CancelAsync only requests cancellation; the form closes without waiting for the
                // worker to stop.
                _worker.CancelAsync();
            }

            this.Close();
            // Continue is enabled by WorkerCompleted once the worker has finished, or by callers
            // through EnableButtonContinue.
            this.DialogResult = DialogResult.OK;
        }

        private void btnBreak_Click(object sender, EventArgs e)
        {
            if (_worker != null)
            {
                // This does the same as Continue but with Abort; the message box below is shown
                // whether or not a worker exists.
                if (_worker != null) _worker.CancelAsync();
                
                this.Close();
                this.DialogResult = DialogResult.Abort;
            }
            DialogResult result = MessageBox.Show(ResourceHelper.GetString("Mathbc10"));
        }
        #endregion

        #region public methods
        
        public List<string> GetProtoLines()
        {
            // Copies only the string items in the list box, so after interactive trimming it
            // returns fewer lines than Lines.
            List<string> listBoxEntries = new List<string>();
            for (int i = 0; i < listBox1.Items.Count; i++)
            {
                string item = listBox1.Items[i] as string;
                if (item != null)
                {
                    listBoxEntries.Add(item);
                }
            }
            return listBoxEntries;
        }

		/// <summary>
		/// Write a message
		/// </summary>
		/// <param name="s"></param>
		public void Writeln(string s)
		{
			// The line goes to both the visible list and _lines; DoEvents lets pending messages,
			// including the repaint, run before the method returns.
			int nrLines = listBox1.Items.Count;
			int x = listBox1.Items.Add(s);
            _lines.Add(s);
            System.Windows.Forms.Application.DoEvents();
		}

        /// <summary>
        /// Write a message with resource key
        /// </summary>
        /// <param name="s"></param>
        public void ResWrLn(string s, string strKey)
        {
            int nrLines = listBox1.Items.Count;
            // The resource text for strKey is written as a new line in both lists.
            string resString = ResourceHelper.GetString(strKey);
            int x = listBox1.Items.Add(resString);
            _lines.Add(resString);
            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>
        /// Write a message with resource key
        /// </summary>
        /// <param name="s"></param>
        public void ResWrLn(string s, string strKey, string strAdd1)
        {
            int nrLines = listBox1.Items.Count;
            // The extra text follows the resource text: a key that resolves to "Nodes: " plus
            // "120" gives "Nodes: 120".
            string resString = ResourceHelper.GetString(strKey) + strAdd1;
            int x = listBox1.Items.Add(resString);
            _lines.Add(resString);
            System.Windows.Forms.Application.DoEvents();
        }


		/// <summary>
		/// Write a message
		/// </summary>
		/// <param name="s"></param>
		public void Write(string s)
		{
			int nrLines = listBox1.Items.Count;
			// Appends to the last line instead of adding a new one: after Writeln("Step 1"),
			// Write(" ok") gives "Step 1 ok". On an empty list nothing changes. The two indexes
			// are computed separately because trimming can make the counts differ.
			int i = nrLines - 1;
			if (i >= 0) listBox1.Items[i] += s;

			i = _lines.Count - 1;
			if (i >= 0) _lines[i] += s;

            System.Windows.Forms.Application.DoEvents();
		}

        /// <summary>
        /// Write a resource string
        /// </summary>
        /// <param name="s"></param>
        public void ResWr(string comment, string strKey)
        {
            // The resource text for strKey is appended to the current last line through Write.
            Write(ResourceHelper.GetString(strKey));
        }


        /// <summary>
        /// Update the header and the list view 
        /// </summary>
        public void FillListView()
        {
            // Replaces the possibly trimmed list box content with the complete _lines log and
            // selects the last entry so that it scrolls into view. On an empty log the index is
            // -1, which clears the selection.
            listBox1.Items.Clear();
            listBox1.ScrollAlwaysVisible = true;
			foreach (string s in _lines) listBox1.Items.Add(s);

            int x = listBox1.Items.Count - 1;
            listBox1.SelectedIndex = x;
		}

		public void EnableButtonContinue(bool enable)
		{
			this.btnContinue.Enabled = enable;
		}
		#endregion

		#region public properties

        /// <summary>
        /// Getter for the output lines
        /// </summary>
        public List<string> Lines
        {
            // Returns the live list rather than a copy, so callers see later writes and can change
            // it.
            get { return _lines; }
        }


		/// <summary>
		/// Like ButtonBreakShow, this is applied to the button only on the next layout pass.
		/// </summary>
		public bool ButtonContinueShow
		{
			get { return _buttonContinueShow; }
			set { this._buttonContinueShow = value; }
		}

		public bool ButtonBreakShow
		{
			get { return _buttonBreakShow; }
			set { this._buttonBreakShow = value; }
		}

		/// <summary>
		/// Write dialog depend on the calculation state
		/// </summary>
        public bool ShowInteractiv
		{
			get { return _showInteractiv; }
			set { this._showInteractiv = value; }
		}
		#endregion

        #region designer

        /// <summary>
        /// Dispose objects
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Disposing components also releases timer1, which InitializeComponent registered in
            // that container.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Initial definitions
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiThermCalcProtocol));
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.btnContinue = new Infragistics.Win.Misc.UltraButton();
            this.btnBreak = new Infragistics.Win.Misc.UltraButton();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // listBox1
            // 
            resources.ApplyResources(this.listBox1, "listBox1");
            this.listBox1.FormattingEnabled = true;
            this.listBox1.Name = "listBox1";
            // 
            // btnContinue
            // 
            resources.ApplyResources(this.btnContinue, "btnContinue");
            this.btnContinue.Name = "btnContinue";
            this.btnContinue.Click += new System.EventHandler(this.btnContinue_Click);
            // 
            // btnBreak
            // 
            resources.ApplyResources(this.btnBreak, "btnBreak");
            this.btnBreak.Name = "btnBreak";
            this.btnBreak.Click += new System.EventHandler(this.btnBreak_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.TimerElapsedEvent);
            // 
            // PsiThermCalcProtocol
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnBreak);
            this.Controls.Add(this.btnContinue);
            this.Controls.Add(this.listBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PsiThermCalcProtocol";
            this.Load += new System.EventHandler(this.PsiThermProtokoll_Load);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.PsiThermCalcProtocol_Layout);
            this.ResumeLayout(false);
        }
        #endregion

    }

}
