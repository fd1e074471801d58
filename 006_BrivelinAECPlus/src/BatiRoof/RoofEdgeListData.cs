using System;
using System.Collections.Generic;
using System.Text;
using System.Diagnostics;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Export;
using Brivelin.CyAEC;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using GarmeZo;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{

    /////////////////////////////////////////////////////////////////////
    [Serializable]

    public class RoofEdgeListData : ReportData, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Edge type ids (GarmeZoEdgeInfo.TypeID) as RoofEdgeListElements counts them.
        /// </summary>
        private static class EdgeType
        {
            public const int Eave = 1, Ridge = 2, HalfRidge = 3, StandardEave = 4, Step = 6, ReverseStep = 7,
                PositiveHip = 8, NegativeHip = 9, Hole = 11;
        }

        private BaseObjectCollList mRoofCollection = new BaseObjectCollList();
        #region public methods
        public static RoofEdgeListData Empty = new RoofEdgeListData();	// static initialization
        /// <summary>
        /// constructor default initialization based on work environment specifications
        /// </summary>
        public RoofEdgeListData()
        {
            // Setup dialog defaults for persistent members from the configuration category of this type
            CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
            args.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultDialogData, this)];
            bool result = this.ReadDefaults(args);
        }

        /// <summary>
        /// copy constructor ... all publicly visible properties (even those not marked with
        /// Persistent-attributes) are being copied
        /// </summary>
        /// <param name="source">source data</param>
        public RoofEdgeListData(RoofEdgeListData source)
        {
            if(source == null)
            {
                throw new CyUtil.BaseArgumentNullException("RoofEdgeListData", "RoofEdgeListData(RoofEdgeListData source)");
            }
            this.CopyValuesFrom(source);
        }

        #region ISerializable Members
        /// <summary>
        /// implementation of custom deserialization for ISerializable objects.
        /// (it is not part of the interface deliberately.)
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected RoofEdgeListData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {

        }
        #endregion

        //////////////////////////////////////////////
        #region ExportHandling
        public bool CreateRoofEdgeList(bool preview)
        {
            try
            {
                // The edge list is always built from the current roof collection, even when no
                // preview is shown.
                RoofEdgeListElements marenElements = new RoofEdgeListElements(mRoofCollection);
                List<StoryWithRoofElements> lista = marenElements.GetRoofEdgeList();
                if(preview)
                {
                    RoofEdgeListPreviewDlg retval = new RoofEdgeListPreviewDlg(lista);
                    // The dialog result is ignored; the method returns true whenever no exception
                    // was thrown.
                    DialogResult rs = retval.ShowDialog();
                    retval.Dispose();
                }
                return true;
            }
            catch(Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                // Exceptions are logged and reported only through the false return.
                return false;
            }
        }
        /// <summary>
        /// Adds the length of one edge to the matching total in temp; edge types not listed below
        /// are ignored.
        /// </summary>
        private void FindLengths(RayXYZ inp,ref RoofValues temp)
        {
            // Tag is assumed to be a GarmeZoEdge; any other tag makes the next line throw.
            GarmeZo.GarmeZoEdge angledEdge = inp.Tag as GarmeZo.GarmeZoEdge;
            int typeid = angledEdge.Info.TypeID;
            switch(typeid)
            {
                case EdgeType.StandardEave:
                // Standard eaves are counted even when inactive. When the end point lies at least
                // 1e-08 higher than the start the edge counts as a right verge, otherwise as a
                // left verge.
                if(angledEdge.P2.z - angledEdge.z >= 1e-08)
                    temp.vergeRight += angledEdge.GetDistanceTo(angledEdge.P2);
                else
                    temp.vergeLeft += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
                case EdgeType.Eave:
                if(angledEdge.Info.IsActive)
                    temp.eaves += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
                case EdgeType.Ridge:
                if(angledEdge.Info.IsActive)
                    temp.ridge += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
                case EdgeType.HalfRidge:
                if(angledEdge.Info.IsActive)
                    temp.halfRidge += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
                // Step and reverse step are both added to the angle total.
                case EdgeType.Step:
                case EdgeType.ReverseStep:
                if(angledEdge.Info.IsActive)
                    temp.angle += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
                // Positive and negative hips are both added to the valley total.
                case EdgeType.PositiveHip:
                case EdgeType.NegativeHip:
                if(angledEdge.Info.IsActive)
                    temp.valley += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
                case EdgeType.Hole:
                if(angledEdge.Info.IsActive)
                    temp.hole += angledEdge.GetDistanceTo(angledEdge.P2);
                break;
        
                default:
                break;
            }

        }
        #endregion

        /// <summary>
        /// RoofCollection property of RoofEdgeListData;
        /// will be persisted (this.RoofCollection)
        /// </summary>
        public BaseObjectCollList RoofCollection
        {
            get
            {
                return mRoofCollection;
            }
            set
            {
                // The assigned collection is kept by reference, not copied.
                mRoofCollection = value;
            }
        }

        /// <summary>
        /// Copies the data-values of this instance to a given destination instance.
        /// Copies the public data but in some cases not the private data members.
        /// </summary>
        /// <param name="destination">the destination (a new instance of same type as this instance)</param>
        public override void CopyValuesTo(CyDialogData destination)
		{
            if(destination == null)
            {
                throw new CyUtil.BaseArgumentNullException("CopyValuesTo");
            }
            // Copying onto itself does nothing.
            if(destination == (CyDialogData)this)
            {
                return;
            }

            // Non-matching types are turned away by the check below, before destData is used.
            RoofEdgeListData destData = destination as RoofEdgeListData;
			if(!(destination is RoofEdgeListData ))
			{
                throw new CyUtil.BaseArgumentException("_ERR_InvalidType");
			}

            base.CopyValuesTo(destination);
            // The collection is shared with the destination by reference, so both instances see
            // later changes to it.
            destData.mRoofCollection = this.mRoofCollection;
		}

        /// <summary>
        /// Adds pages to a controller page (mostly a component of a dialog, for example MasterDataPage)
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        public override bool AddDialogPages(CyDialogPageArgs args)
		{
            if(args == null)
            {
                return false;
            }
            // Two pages are added: the generic report page and the roof edge page, both bound to
            // this instance and placed under the parent node if there is one, otherwise in the
            // container.
            ReportDataPage page = new ReportDataPage();
			page.TreeImage  = ResourceHelper.LoadBitmap("RoofEdgeList16.bmp", 16);
            page.ListImage  = ResourceHelper.LoadBitmap("RoofEdgeList64.bmp", 32);
			page.SetDataReference(this);

            if(args.ParentPageNode != null)
            {
                args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                args.PageContainer.PageNodes.Add(page);
            }


            RoofEdgeListPage edPage = new RoofEdgeListPage();
            edPage.TreeImage  	= ResourceHelper.LoadBitmap("RoofEdgeList32.bmp", 16);
            edPage.ListImage    = ResourceHelper.LoadBitmap("RoofEdgeList64_2.bmp", 32);
            edPage.Text = ResourceHelper.GetString("EX.RoofEdgeList.Text");
            edPage.SetDataReference(this);

            if(args.ParentPageNode != null)
            {
                args.ParentPageNode.PageNodes.Add(edPage);
            }
            else
            {
                args.PageContainer.PageNodes.Add(edPage);
            }
            return true;
		}

        /// <summary>
        /// Reads default-configuration values for this instance from a CyDialogDefaultsEventArgs.ConfigCategory
        /// instance. See the SDK documentation for more details on configuration management.
        /// </summary>
        /// <param name="eventArgs">the event args instance (contains the handle the the configuration category instance)</param>
        /// <returns>true to indicate success, false otherwise</returns>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            return base.ReadDefaults(eventArgs);
        }

        /// <summary>
        /// Writes default-configuration values of this instance of a CyDialogDefaultsEventArgs.ConfigCategory
        /// instance. See the SDK documentation for more details on configuration management.
        /// </summary>
        /// <param name="eventArgs">the event args instance (contains the handle the the configuration category instance)</param>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            return base.WriteDefaults(eventArgs);
        }

        /// <summary>
        /// Creates a clone of this instance.
        /// </summary>
        /// <returns>a new instance of type (this instance data filled in)</returns>
        public override object Clone()
        {
            // The clone goes through the copy constructor and so shares the roof collection with
            // this instance.
            RoofEdgeListData newData = new RoofEdgeListData(this);
            return newData;
        }

        /// <summary>
        /// Populates a System.Runtime.Serialization.SerializationInfo with the data needed to serialize
        /// this RoofEdgeListData instance.
        /// (all values to be serialized must have been marked with a PersistentAttribute-attribute)
        /// </summary>
        /// <param name="info">The System.Runtime.Serialization.SerializationInfo to populate with data</param>
        /// <param name="context">The destination (see System.Runtime.Serialization.StreamingContext) for this serialization</param>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // call base class Serialize
            base.GetObjectData(info, context);
        }
        #endregion
    }
}
