/*
 * Argument holders for the wizard: one carries the CyWizard it was built with. The other carries
 * the page being left and the page to be shown, and it inherits Cancel from CancelEventArgs so
 * that a handler can stop the switch.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace Brivelin.CyGUI.Base
{
    public class CyWizardPageArgs
    {
        private CyWizard m_wizardDialog;

        public CyWizardPageArgs(CyWizard wizardDialog)
        {
            this.m_wizardDialog = wizardDialog;
        }

        public CyWizard WizardDialog
        {
            get { return this.m_wizardDialog; }
        }
    }

    public class CyWizardPageSelectionCancelEventArgs : CancelEventArgs
    {
        private CyWizardPage m_currentPage;
        private CyWizardPage m_nextPage;

        /// <summary>
        /// Neither page is checked, so either may be null.
        /// </summary>
        public CyWizardPageSelectionCancelEventArgs(CyWizardPage currentPage, CyWizardPage nextPage)
        {
            this.m_currentPage = currentPage;
            this.m_nextPage = nextPage;
        }

        public CyWizardPage CurrentPage
        {
            get { return this.m_currentPage; }
        }

        public CyWizardPage NextPage
        {
            get { return this.m_nextPage; }
        }

    }
}
