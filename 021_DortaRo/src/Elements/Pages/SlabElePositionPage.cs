/*
 * Edits where a slab sits, its reference location (top, middle or bottom) and a distance, on a
 * dialog page whose Data is a SlabNcBaseProperties instance. OnInitDialogPage caches the owning
 * element and clones its properties, and UpdateDialogData copies between the controls and Data.
 * ApplyProps then previews through an active 3D tool or rebuilds the element's view object.
 * OnFinishingDialogPage writes back on OK, or restores the clone on any other result when no tool
 * is active. A pre-initialize constructor reads only the title and size from resources.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Resources;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using DortaRo.Elements;
using DortaRo.Elements.SlabElements;

namespace DortaRo.Elements.Pages
{
    ///<summary>
    ///Dialogseite für die Lage einer Decke: Bezugsposition (oben, Mitte, unten) und Abstand.
    ///</summary>
    public partial class SlabElePositionPage : Brivelin.CyGUI.Base.CyUserDialogPage
    {
        #region Private/Protected Fields
        /// <summary>
        /// Owning element of Data, set in OnInitDialogPage and written by ApplyProps and the cancel
        /// path.
        /// </summary>
        SlabNcBaseElement slabNcBaseElement = null;
        /// <summary>
        /// Snapshot of the element's properties at open time, the source for undoing live changes
        /// on cancel.
        /// </summary>
        SlabNcBaseProperties startNcBaseProperties = null;
        #endregion //Private/Protected Fields

        #region Private/Protected Properties
        ///<summary>
        ///Die Decken-Eigenschaften
        ///</summary>
        private SlabNcBaseProperties NcBaseProperties
        {
            get
            {
                // Null when Data is absent or not slab properties.
                return Data as SlabNcBaseProperties;
            }
        }

        ///<summary>
        ///Ein 3D-Tool, welches aktiv ist und von diesem Dialog etwaige Änderungen zu Live-Vorschau vornehmen kann.
        ///</summary>
        private SlabToolBase CurrentTool3D
        {
            get
            {
                // Walks from Data to its parent element to that element's tool on every read,
                // ignoring the cached field; any missing link yields null.
                SlabNcBaseProperties props = NcBaseProperties;
                if (props == null)
                {
                    return null;
                }

                SlabNcBaseElement slabNcBaseElement = props.Parent as SlabNcBaseElement;
                if (slabNcBaseElement == null)
                {
                    return null;
                }

                return slabNcBaseElement.universalTool3D as SlabToolBase;
            }
        }
        #endregion //Private/Protected Properties

        #region Constructors
        ///<summary>
        ///Wird automatisch von der GUI aufgerufen, so dass man selbst keinen Aufruf tätigen muss.
        ///</summary>
        public SlabElePositionPage()
            : this(false)
        {
        }

        ///<summary>
        ///Wird automatisch von der GUI aufgerufen, so dass man selbst keinen Aufruf tätigen muss.
        ///preInitialize gibt an, ob diese Seite nur zum Ermitteln des Dialog-Titels und Größe ist oder zum Editieren.
        ///</summary>
        public SlabElePositionPage(bool preInitialize)
        {
            if (preInitialize)
            {
                // Only the title and client size are taken from resources here, without building
                // controls; the cast requires the "$this.ClientSize" entry.
                preInitialized = true;

                ResourceManager resources = new System.Resources.ResourceManager(this.GetType());
                preInitSize = (Size)resources.GetObject("$this.ClientSize");
                preInitText = resources.GetString("$this.Text");
            }
            else
            {
                InitializeComponents();
            }
        }
        #endregion Constructors

        #region Public Methods
        ///<summary>
        ///PostInitialize wird automatisch ausgeführt, sobald die Dialogseite zur Anzeige kommt
        ///</summary>
        public override void PostInitialize()
        {
            base.PostInitialize();

            // Builds the controls once the page is about to be shown, after the base
            // post-initialization.
            InitializeComponents();
        }

        ///<summary>
        ///Controller-Funktion:
        ///Eingaben von der GUI werden auf die WindowsDataObject-Daten verteilt.
        ///After    -> True, Update nach DataObject; False, Update nach GUI
        ///Rückgabe -> CyUpdateDialogDataResult = Steuerung, ob und ggf. wie der Dialog neu aufgebaut werden soll.
        ///</summary>
        protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // Blocks re-entry while the controls are filled, so a nested call cannot copy partly
            // filled values back into Data.
            if (updatingDialogData) return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;

            SlabNcBaseProperties props = NcBaseProperties;
            // Non-slab Data is reported as DataTypeInvalid and nothing is changed.
            if (props == null) return Brivelin.CyGUI.Base.UpdateDialogDataResult.DataTypeInvalid;

            Brivelin.CyGUI.Base.UpdateDialogDataResult result;

            if (updateDialogData == false) // Gui fuellen
            {
                updatingDialogData = true;

                // The distance goes into the editor named for thickness.
                numericEditor_SlabThickness.Value = props.Distance;

                // top selects index 0 and middle index 1, and bottom or any unknown location
                // selects index 2.
                switch (props.Location)
                {
                    case eSlabLocation.top : optionSet_Position.CheckedIndex = 0; break;
                    case eSlabLocation.middle: optionSet_Position.CheckedIndex = 1; break;
                    case eSlabLocation.bottom: default: optionSet_Position.CheckedIndex = 2; break;
                }

                var dmy = CurrentTool3D;
                result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DialogUpdated;
            }
            else // daten in die dialogData zurückfüllen
            {
                // Written to Data before ApplyProps, which reads its values from Data.
                props.Distance         = numericEditor_SlabThickness.Value;

                // Index 0 gives top and 1 gives middle, while 2 and any other index give bottom.
                switch (optionSet_Position.CheckedIndex)
                {
                    case 0 : props.Location = eSlabLocation.top; break;
                    case 1 : props.Location = eSlabLocation.middle; break;
                    case 2 : default: props.Location = eSlabLocation.bottom; break;
                }

                try
                {
                    var dmy = CurrentTool3D;
                    // F5 makes ApplyProps redraw the tool cursor in all views without a
                    // cursor-style check.
                    ApplyProps(Keys.F5);
                }
                catch (Exception ex)
                {
                    // Errors from the preview are only logged; Data keeps the new values and the
                    // call still returns DataValidated.
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                }

                result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataValidated;
            }

            updatingDialogData = false;

            return result;
        }

        ///<summary>
        ///OnInitDialogPage wird automatisch ausgeführt, 
        ///bevor die Dialogseite zur Anzeige kommt
        ///</summary>
        protected override void OnInitDialogPage(Object sender, Brivelin.CyGUI.Base.CyInitDialogEventArgs e)
        {
            // Exceptions while capturing the element are swallowed so the base handler still runs,
            // but the early return for non-slab Data skips it.
            try
            {
                #region for special live elements
                SlabNcBaseProperties props = NcBaseProperties;
                if (props == null)
                {
                    #region special Element
                    return;
                    #endregion
                }

                if (props != null)
                {
                    slabNcBaseElement = props.Parent as SlabNcBaseElement;
                    if (slabNcBaseElement != null)
                    {
                        // Cloned from the element's own properties rather than Data, so cancel
                        // brings back the element's state from before the dialog.
                        startNcBaseProperties = slabNcBaseElement.NcBaseProperties.Clone() as SlabNcBaseProperties;
                    }
                }
                #endregion
            }
            catch { }

            base.OnInitDialogPage(sender, e);
        }

        ///<summary>
        ///OnFinishingDialogPage wird automatisch ausgeführt, sobald der Dialog wieder geschlossen wird.
        ///</summary>
        protected override void OnFinishingDialogPage(Object sender, Brivelin.CyGUI.Base.CyFinishDialogEventArgs e)
        {
            #region for special live elements
            // Every result other than OK is treated as a cancel.
            if (e.Result != System.Windows.Forms.DialogResult.OK)
            {
                // Nothing is restored while a 3D tool is active or when init captured no element
                // or clone.
                if (slabNcBaseElement != null && startNcBaseProperties != null && CurrentTool3D == null)
                {
                    #region restore start values
                    SlabNcBaseProperties props = NcBaseProperties;
                    if (props == null)
                    {
                        #region special element
                        #endregion
                    }
                    else
                    {
                        // Reset Data from the snapshot, refill the controls, then copy Data into
                        // the element and rebuild its view, so all three end on the start values.
                        props.CopyValuesFrom(startNcBaseProperties);
                        var dummy = UpdateDialogData(false);

                        slabNcBaseElement.NcBaseProperties.CopyValuesFrom(props);
                        slabNcBaseElement.CreateSlabNcBaseElementViewObject();
                    }
                    #endregion
                }
            }
            else
            {
                // OK writes the controls to Data and applies them once more.
                var dummy = UpdateDialogData(true);
            }
            #endregion

            base.OnFinishingDialogPage(sender, e);
        }
        #endregion //Public Methods

        #region Private/Protected Methods
        //Aktualisiert den View
        private void ApplyProps(Keys keys)
        {
            SlabNcBaseProperties props = NcBaseProperties;
            if (props == null)
            {
                return;
            }

            #region New 3D_Tool
            // When a tool is active, the preview goes to the tool alone and the element is left
            // untouched.
            SlabToolBase tool3D = CurrentTool3D;
            if (tool3D != null)
            {
                // Data is lent to the tool only for this call and the reference is cleared before
                // returning.
                tool3D.CurrentPropsRef = props;
                // The height comes from Thickness, which this page does not edit; Distance and
                // Location are available to the tool through CurrentPropsRef.
                tool3D.CrossSectionHeight = props.Thickness;

                // F5 redraws unconditionally; other keys redraw only if ChangeCursorStyle returns
                // true.
                if (keys == Keys.F5)
                {
                    tool3D.ShowCursorInAllViews();
                }
                else if (tool3D.ChangeCursorStyle(keys) == true)
                {
                    tool3D.ShowCursorInAllViews();
                }

                tool3D.CurrentPropsRef = null;

                return;
            }
            #endregion //New_3D_Tool

            #region per dpoViewObject in Tree-View Collection
            // Without a tool, the element takes over the edited values and its view object is
            // recreated.
            if (slabNcBaseElement != null)
            {
                slabNcBaseElement.NcBaseProperties.CopyValuesFrom(props);
                slabNcBaseElement.CreateSlabNcBaseElementViewObject();
            }
            #endregion //per dpoViewObject in Tree-View Collection
        }
        #endregion //Private/Protected Methods
    }
}
