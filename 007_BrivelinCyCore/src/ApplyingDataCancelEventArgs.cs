using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore
{
    /// <summary>
    /// Describes the args for the ApplyingData event on a CyDataViewEditor.
    /// </summary>
    public class ApplyingDataCancelEventArgs : CancelEventArgs
    {

        /// <summary>
        /// Exactly one of dataObjects and data is set by each constructor; the other stays null,
        /// which tells a handler the source of the pending changes.
        /// </summary>
        IList dataObjects;
        CyDialogData data;
        CyDialogChangeEventArgs eventArgs;

        /// <summary>
        /// Constructs a new ApplyingDataCancelEventArgs.
        /// </summary>
        /// <param name="dataObjects">The data objects for which the changes will be applied.</param>
        /// <param name="eventArgs">The original args from the dialog.</param>
        public ApplyingDataCancelEventArgs(
            IList dataObjects,
            CyDialogChangeEventArgs eventArgs)
        {
            this.dataObjects = dataObjects;
            // Null here marks these args as covering data objects; Data then returns null.
            this.data = null;
            this.eventArgs = eventArgs;
        }

        /// <summary>
        /// Constructs a new ApplyingDataCancelEventArgs.
        /// </summary>
        /// <param name="data">The data shown in the data dialog for which the changes will be applied.</param>
        /// <param name="eventArgs">The original args from the dialog.</param>
        public ApplyingDataCancelEventArgs(
            CyDialogData data,
            CyDialogChangeEventArgs eventArgs)
        {
            // Null here marks these args as covering dialog data; DataObjects then returns null.
            this.dataObjects = null;
            this.data = data;
            this.eventArgs = eventArgs;
        }

        /// <summary>
        /// Gets the data objects for which the changes will be applied.
        /// </summary>
        /// <value>The data objects for which the changes will be applied.</value>
        public IList DataObjects
        {
            // Returns the list passed in, or null when built from dialog data. Cancel is inherited
            // from CancelEventArgs and starts false.
            get { return dataObjects; }
        }

        /// <summary>
        /// Gets the data shown in the data dialog for which the changes will be applied.
        /// </summary>
        /// <value>The data for which the changes will be applied.</value>
        public CyDialogData Data
        {
            get { return data; }
        }

        /// <summary>
        /// Gets the original event args from the dialog.
        /// </summary>
        /// <value>The original event args from the dialog.</value>
        public CyDialogChangeEventArgs EventArgs
        {
            get { return eventArgs; }
        }

    }
}
