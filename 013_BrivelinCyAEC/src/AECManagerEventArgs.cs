/*
 * Wraps a sender object and a data object for event handlers, as an EventArgs subclass. The
 * constructor stores both exactly as given, with no null checks.
 */
using System;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyCatalog;
using Brivelin.CyNcStruct;
using Brivelin.MeltaBex;

using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinTabControl;

namespace Brivelin.CyAEC 
{
    public class AECManagerEventArgs : System.EventArgs
    {
        public AECManagerEventArgs(object sender, object data)
        {
            senderObject = sender;
            dataObject = data;
        }

        private object senderObject;
        private object dataObject;
        /// <summary>
        /// The setters are public, so any code holding this instance can replace the sender or data
        /// after construction.
        /// </summary>
        public object Sender { set{senderObject = value;} get {return senderObject;} }        
        public object Data  { set{dataObject = value;} get {return dataObject;} }        
    }
}
