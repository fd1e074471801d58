/*
 * Builds a trim-cut element that keeps a BeamTrimCutProperties object in its property list and
 * takes its solids from the node elements in that object's ObjectsBuffer. The two static commands
 * create such an element for the tool's document and show it as a dialog. On OK with a non-empty
 * buffer they record one undo entry for the objects in Objects. Then each object, paired by index
 * with a buffer entry, gets the document, a new bough built from that entry and an update call.
 * Only CutObjects switches the view managers off around this work.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI;
using Brivelin.CySolid;
using Brivelin.CyAEC.Elements;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;

using Brivelin.AECPlus.Elements.Common;
using System.Drawing.Design;

namespace Brivelin.AECPlus.Elements.Beams
{
    #region BaseBeamTrimCut Class

    public class BaseBeamTrimCut : AECElement
    {
        #region constructors

        /// <summary>
        /// Without a document the element builds its solids at once; the constructor taking a
        /// document leaves that to a later ConstructSolidGeometry or OnAppliedData.
        /// </summary>
        public BaseBeamTrimCut(BeamTrimCutProperties props)
            : base((Document)null)
        {
            this.objectProps.Add(props);
            this.ConstructSolidGeometry();
        }

        public BaseBeamTrimCut(Document doc, BeamTrimCutProperties props)
            : base(doc)
        {
            this.objectProps.Add(props);
        }

        public BaseBeamTrimCut(BaseBeamTrimCut source)
            : base(source)
        {
        }

        public override object Clone()
        {
            return new BaseBeamTrimCut(this);
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            // Solids are rebuilt only when no inner event arguments came with the applied data, a
            // null argument included; otherwise only the base handling runs.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                this.ConstructSolidGeometry();
            }
        }

        public override object CloneUndo()
        {
            return new BaseBeamTrimCut(this);
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Every case falls through to the default, so all casings return the same resource
            // string as it stands.
            switch (nameCase)
            {
                case TypeNameCase.LowerCase:
                    goto default;

                case TypeNameCase.UpperCase:
                    goto default;

                case TypeNameCase.Capital:
                    goto default;

                default:
                    return ResourceHelper.GetString("Common_TrimCut");
            }
        }

        #endregion

        #region methods

        public override void ConstructSolidGeometry()
        {
            // Old solids are cleared first so repeated calls do not pile up copies; each buffered
            // node rebuilds its own solids before they are appended in buffer order, and an empty
            // buffer leaves no solids.
            this.ClearSolidGeometry();

            IIBaseObjectEnumerator e = this.TrimProps.ObjectsBuffer.GetEnumerator();
            {
                while (e.MoveNext())
                {
                    AECNcNodeElement nodeElement = (AECNcNodeElement)e.Current;
                    nodeElement.ConstructSolidGeometry();
                    this.Solids.AddRange(nodeElement.Solids);
                }
            }
        }

        public static void CutObjects(Tool theTool, BeamTrimCutProperties properties)
        {
            // Only a true result here makes the finally block switch the view managers back on,
            // and that block runs on OK, on cancel and after an exception alike.
            bool viewUpdateState = theTool.Document.DisableAllViewMans(
                        ViewManEnableToggleFlags.None);
            try
            {
                Document document = theTool.Document;

                BaseBeamTrimCut trimCtrl = new BaseBeamTrimCut(document, properties);
                if (DialogResult.OK == trimCtrl.ShowDialog(CyCore.Application.MDIParent as IWin32Window))
                {
                    BeamTrimCutProperties trimProp = trimCtrl.TrimProps;
                    if (trimProp.ObjectsBuffer.Count > 0)
                    {
                        // The undo entry is filled with the objects and closed before the loop
                        // changes them; an empty buffer skips both the undo entry and the changes.
                        TreeUndoEntry undoEntry = new TreeUndoEntry(document,
                            UndoManager.UndoType.Deleted, ResourceHelper.GetString("Common_TrimCut"));
                        undoEntry.AddUndoElementList(trimProp.Objects);
                        undoEntry.CloseEntry();

                        // The loop runs over Objects but also indexes ObjectsBuffer, so the buffer
                        // must hold at least as many entries; buffer entry i belongs to object i.
                        for (int i = 0; i < trimProp.Objects.Count; i++)
                        {
                            AECNcNodeElement expListAEC = trimProp.Objects[i] as AECNcNodeElement;
                            AECNcNodeElement bufListAEC = trimProp.ObjectsBuffer[i] as AECNcNodeElement;

                            expListAEC.Document = document;
                            bufListAEC.Document = document;

                            NcTree tree = new NcTree();
                            // Each object gets a fresh tree whose root takes the buffered node's
                            // bough as a client, and the value AddClient returns becomes the
                            // object's bough.
                            expListAEC.Bough = tree.Root.AddClient(bufListAEC.Bough);

                            expListAEC.SetManuel(ComponentManuelFlags.geometrical);
                            expListAEC.CallUpdateModifiedObjectChanged();
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Exceptions are only logged at debug level with their stack trace, so objects
                // already changed in the loop stay changed and the caller sees no error.
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
            finally
            {
                if (viewUpdateState)
                    theTool.Document.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Same dialog, undo and pairing steps as CutObjects, without switching the view managers
        /// off and on around them.
        /// </summary>
        public static void CutAlongObjects(Tool theTool, BeamTrimCutProperties properties)
        {
            try
            {
                Document document = theTool.Document;

                BaseBeamTrimCut trimCtrl = new BaseBeamTrimCut(document, properties);
                if (DialogResult.OK == trimCtrl.ShowDialog(CyCore.Application.MDIParent as IWin32Window))
                {
                    BeamTrimCutProperties trimProp = trimCtrl.TrimProps;
                    if (trimProp.ObjectsBuffer.Count > 0)
                    {
                        TreeUndoEntry undoEntry = new TreeUndoEntry(document,
                                UndoManager.UndoType.Deleted, ResourceHelper.GetString("Common_TrimCut"));
                        undoEntry.AddUndoElementList(trimProp.Objects);
                        undoEntry.CloseEntry();

                        for (int i = 0; i < trimProp.Objects.Count; i++)
                        {
                            AECNcNodeElement expListAEC = trimProp.Objects[i] as AECNcNodeElement;
                            AECNcNodeElement bufListAEC = trimProp.ObjectsBuffer[i] as AECNcNodeElement;

                            expListAEC.Document = document;
                            bufListAEC.Document = document;

                            NcTree tree = new NcTree();
                            expListAEC.Bough = tree.Root.AddClient(bufListAEC.Bough);

                            expListAEC.SetManuel(ComponentManuelFlags.geometrical);
                            expListAEC.CallUpdateModifiedObjectChanged();
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
        }

        #endregion

        #region properties

        /// <summary>
        /// Looks up the properties by type in the element's property list; the result is null when
        /// no entry of that type is found.
        /// </summary>
        public BeamTrimCutProperties TrimProps
        {
            get
            {
                return objectProps.GetTypedObject(typeof(BeamTrimCutProperties)) as BeamTrimCutProperties;
            }
        }

        #endregion
    }

    #endregion
}
