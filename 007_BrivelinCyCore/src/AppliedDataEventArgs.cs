using System;
using System.Collections.Generic;
using System.Collections;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore
{
    /// <summary>
    /// Describes the args for the AppliedData event on a CyDataViewEditor.
    /// </summary>
    public class AppliedDataEventArgs : EventArgs
    {

        /// <summary>
        /// Exactly one of dataObjects and data is set by each constructor; the other stays null, so
        /// a handler can tell which source raised the event.
        /// </summary>
        IList dataObjects;
        CyDialogData data;
        CyDialogChangeEventArgs eventArgs;
        
        /// <summary>
        /// Constructs a new AppliedDataEventArgs.
        /// </summary>
        /// <param name="dataObjects">The data objects for which the changes where applied.</param>
        /// <param name="eventArgs">The original args from the dialog when changes occured.</param>
        public AppliedDataEventArgs(
            IList dataObjects,
            CyDialogChangeEventArgs eventArgs)
        {
            this.dataObjects = dataObjects;
            // Null here marks these args as coming from data objects rather than from dialog data.
            this.data = null;
            this.eventArgs = eventArgs;
        }

        /// <summary>
        /// Constructs a new AppliedDataEventArgs.
        /// </summary>
        /// <param name="data">The dialog from which the changes were made.</param>
        /// <param name="eventArgs">The original args from the dialog when changes occured.</param>
        public AppliedDataEventArgs(
            CyDialogData data,
            CyDialogChangeEventArgs eventArgs)
        {
            // Null here marks these args as coming from dialog data; DataObjects then returns
            // null.
            this.dataObjects = null;
            this.data = data;
            this.eventArgs = eventArgs;
        }

        /// <summary>
        /// Gets the data objects for which the changes where applied.
        /// </summary>
        /// <returns>The data objects for which the changes where applied.</returns>
        public IList DataObjects
        {
            // Returns the list passed in, or null when built from dialog data, so handlers must
            // check before iterating.
            get { return dataObjects; }
        }

        /// <summary>
        /// Gets the dialog from which the changes were made.
        /// </summary>
        /// <value>The dialog from which the changes were made.</value>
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
            // The dialog's args are passed through unchanged, so handlers see the same instance
            // the dialog raised.
            get { return eventArgs; }
        }
    }
}
