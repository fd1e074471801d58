/*
 * Floating tool window that hosts options controls, opens without taking focus and remembers only
 * its position. Enter closes it as a forced close that the user did not request, and Escape or the
 * title bar closes it as a user close. After it closes, each hosted ToolOptionsControl that has a
 * tool is handled. A mandatory control makes its tool finish as aborted, and the tool is popped
 * from the tool stack only on a user close that did not end in GoOn. An optional control is
 * detached from its tool, and on a user close it is also unchecked in the settings for that tool
 * type.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Tools
{
    public class ToolOptionsWindow : Form
    {
        public ToolOptionsWindow()
        {
            this.InitializeComponent();
            // Persists the position only, with the MDI form's client rectangle passed as the area.
            m_persistFormProps = new CyPersistFormProps(this,CyPersistFormProps.PersistType.PositionOnly,null,Application.MDIForm.ClientRectangle,true,	"ToolOptionsWindow");
        }

        public bool UserClosed
        {
            get {
                return this.m_userClosed;
            }
            set {
                m_userClosed = value;
            }
        }

        public bool BeingClosed
        {
            get { return this.m_beingClosed; }
        }

        protected override bool ShowWithoutActivation
        {
            get { return true; }
        }

        private void OnClosing()
        {
            // A call that arrives while the loop below is still running returns at once, so no
            // control is handled twice.
            if (m_beingClosed)
                return;

            m_beingClosed = true;
            foreach (Control ctrl in this.Controls)
            {
                ToolOptionsControl optionsControl = ctrl as ToolOptionsControl;
                // OnBeforeCloseControl runs only when Enter forced the close.
                if ((this.m_forcedClose) && (optionsControl != null))
                {
                    optionsControl.OnBeforeCloseControl(this);
                }
                if ((optionsControl != null) && (optionsControl.ParentTool != null))
                {
                    ToolStack toolStack = optionsControl.ParentTool.Document.ToolStack;
                    if (toolStack != null)
                    {
                        if (!optionsControl.OptionalControl)
                        {
                            Tool.Result result = optionsControl.ParentTool.Finish(/* aborted = */ true);
                            // GoOn means the tool reset itself (for example a point tool dropping
                            // a run in progress) and stays on the stack. Any other result pops it,
                            // but only on a user close.
                            if ((result != Tool.Result.GoOn) && m_userClosed)
                            {
                                Tool tool = toolStack.Pop(result);
                            }
                        }
                        else
                        {
                            if (m_userClosed)
                            {
                                // Unchecking by tool type means the settings no longer show this
                                // options control for any tool of that type.
                                Application.Settings.Tool.ToolsWithOptionsControl.SetCheckedState(optionsControl.ParentTool.GetType(), false);
                            }
                            // Detaches the optional panel from its tool, which stays active.
                            optionsControl.ParentTool.OptionsControl = null;
                        }
                    }
                }
            }
            // Clears the guard so that a later close is handled again.
            m_beingClosed = false;
        }

        private void OnKeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                // Enter closes without counting as a user close, so mandatory tools are not popped
                // and optional settings are left unchanged.
                case Keys.Enter:
                    m_forcedClose = true;
                    m_userClosed = false;
                    this.Close();
                    break;

                // Escape leaves m_forcedClose as it was, so OnBeforeCloseControl does not run
                // unless Enter set it earlier.
                case Keys.Escape:
                    m_userClosed = true;
                    this.Close();
                    break;
            }
        }

        private void OnClosed(object sender, EventArgs e)
        {
            // Runs the close handling after the form has already closed, not while it is closing.
            OnClosing();
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ToolOptionsWindow));
            this.SuspendLayout();
            // 
            // ToolOptionsWindow
            // 
            resources.ApplyResources(this, "$this");
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = "ToolOptionsWindow";
            this.ShowInTaskbar = false;
            this.Closed += new System.EventHandler(this.OnClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnKeyDown);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Starts as true, so a close from the title bar or in code counts as a user close unless
        /// Enter cleared it.
        /// </summary>
        private bool m_userClosed = true;
        private bool m_forcedClose = false;
        private bool m_beingClosed = false;
        private ICyPersistFormProps m_persistFormProps;
    }
}
