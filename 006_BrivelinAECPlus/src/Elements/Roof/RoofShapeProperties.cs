/*
 * Holds the dialog data of a roof shape and builds a 3D preview of it. The section list is not
 * stored; it is rebuilt lazily from the BaseRoofSection children of either the roof buffer, while
 * the dialog is active, or the parent object. That list is cached in theSectionList until
 * ClearBuffer drops it, and setting the buffer or the dialog flag, copying values and serializing
 * all clear the cache. For the preview, the current data is first pushed into the buffered roof
 * shape, its sections are gathered into a RoofStyleProperties, and a BaseRoof built from them is
 * rebuilt and shown in Preview3D. Beyond the base data, only the merge group flags and the free
 * timber work switch are serialized.
 */
using System;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Renderer;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Roof
{
    [Serializable]
    public class RoofShapeProperties : RoofStyleProperties,ICyDialogPreviewProvider
    {


        /// <summary>
        /// keeps the sectionlist that is returned from the bati-item
        /// </summary>
        RoofSectionList theSectionList;


        /// <summary>
        /// Roof shape that the dialog edits. ApplyDataInternal and the preview methods write this
        /// object's data into it, and RoofSections reads its children while the dialog flag is set.
        /// </summary>
        private BaseRoofShape theRoofBuffer;
        private bool theDialogIsActive;
        /// <summary>
        /// Replaces the inherited default section with a new Section built from it with Guid.Empty
        /// and then initialised. Default materials are created only if the collection exists and is
        /// empty.
        /// </summary>
        public RoofShapeProperties()
            : base(typeof(BaseRoofShape))
        {
            DefaultSection = new Section(base.DefaultSection, Guid.Empty);
            DefaultSection.Init();
            if (materials != null)
            {
                if (materials.Count < 1)
                    CreateDefaultMaterials();
            }
        }

        public RoofShapeProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {

            DefaultSection = new Section(base.DefaultSection, Guid.Empty);
            DefaultSection.Init();
            if (materials != null)
            {
                if (materials.Count < 1)
                    CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// Uses the given section as default section directly, with no Init call and no default
        /// materials.
        /// </summary>
        public RoofShapeProperties(Section defaultSection)
            : base(typeof(BaseRoofShape))
        {
            DefaultSection = defaultSection;
        }

        /// <summary>
        /// The base copy carries the base data, and the section cache starts empty so it is rebuilt
        /// for the new owner. Unlike CopyValuesFrom, theRoofBuffer and theDialogIsActive are not
        /// copied, so a clone has no buffer and its dialog flag off.
        /// </summary>
        public RoofShapeProperties(RoofShapeProperties source)
            : base(source)
        {
            theSectionList = null;
            isMergeGroupElement = source.isMergeGroupElement;
            isFreeTimberWork = source.isFreeTimberWork;
        }

        public RoofShapeProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

            // Absent entries are tolerated: any exception while reading falls back to 0 for the
            // merge group flags and to true for free timber work, whereas a newly constructed
            // instance starts with false.
            try { isMergeGroupElement = (int)info.GetValue("IsMergeGroupElement", typeof(int)); }
            catch { isMergeGroupElement = 0; }

            try { isFreeTimberWork = (bool)info.GetValue("IsFreeTimberWork", typeof(bool)); }
            catch { isFreeTimberWork = true; }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Drops the cached section list first, so the next RoofSections read after saving
            // rebuilds it from the current children.
            ClearBuffer();
            base.GetObjectData(info, context);
            info.AddValue("IsMergeGroupElement", isMergeGroupElement);
            info.AddValue("IsFreeTimberWork", isFreeTimberWork);
        }

        #region ICloneable Members

        public override object Clone()
        {
            return new RoofShapeProperties(this);
        }
        /// <summary>
        /// Copies the buffer reference, the two persisted flags and the dialog flag, then clears
        /// the target's cache because its section source may have changed. A null on either side
        /// copies nothing; this includes a CyDialogData of another type passed through the 'as'
        /// casts below.
        /// </summary>
        private static void CopyFields(RoofShapeProperties target, RoofShapeProperties source)
        {
            if (target != null & source != null)
            {
                target.theRoofBuffer = source.theRoofBuffer;
                target.isMergeGroupElement = source.isMergeGroupElement;
                target.isFreeTimberWork = source.isFreeTimberWork;
                target.theDialogIsActive = source.theDialogIsActive;
                target.ClearBuffer();
            }
        }

        /// <summary>
        /// Base values go first, then the fields of this class. A destination that is not a
        /// RoofShapeProperties gets only the base values.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            base.CopyValuesTo(destination);
            CopyFields(destination as RoofShapeProperties, this);
        }
        public override void CopyValuesFrom(CyDialogData source)
        {
            base.CopyValuesFrom(source);
            CopyFields(this, source as RoofShapeProperties);
        }
        #endregion

        #region IAECPropertyPreview Members

        /// <summary>
        /// Pushes the dialog data into the buffered roof shape; with no buffer set it does nothing.
        /// </summary>
        public override void ApplyDataInternal()
        {
            BaseRoofShape roof = theRoofBuffer;
            if (roof != null)
            {
                roof.ApplyDataToRoofShape(this);
            }
        }
        /// <summary>
        /// Returns null when no roof buffer is set. Otherwise the buffer first receives the current
        /// data so its section children are current. A RoofStyleProperties copy of this object then
        /// has its section list replaced by the Data of each BaseRoofSection child, in enumeration
        /// order. The new BaseRoof is stored as PreviewObject before Rebuild and tagged onto
        /// Preview3D, so Preview3D has to be set before this runs.
        /// </summary>
        private BaseRoof CreateBaseRoofAndApplyValues()
        {
            BaseRoof result = null;
            BaseRoofShape roof = theRoofBuffer;
            if (null != roof)
            {
                //apply all current data
                roof.ApplyDataToRoofShape(this);
                RoofStyleProperties rprops = new RoofStyleProperties(this);
                rprops.RoofSections.Clear();
                IIBaseObjectEnumerator baseEnum = roof.FindChildren(typeof(BaseRoofSection), false).GetEnumerator();
                try
                {
                    while (baseEnum.MoveNext())
                    {
                        BaseRoofSection brs = (BaseRoofSection)baseEnum.Current;
                        rprops.RoofSections.Add(brs.SectionProperties.Data);
                    }
                }
                finally
                {
                    // The enumerator is disposed in finally, and only if it implements
                    // IDisposable, so it is released even when a cast inside the loop throws.
                    IDisposable disp = baseEnum as IDisposable;
                    if (disp != null) disp.Dispose();
                }

                result = new BaseRoof(rprops, true);
                this.PreviewObject = result;
                result.Rebuild();
                
                this.Preview3D.Tag = this.PreviewObject;
            }
            return result;
        }
        /// <summary>
        /// Updates an existing preview in place. The same BaseRoof keeps its RoofProps object,
        /// whose section list is emptied and refilled from the buffer's children before Rebuild.
        /// Does nothing when PreviewObject is not a BaseRoof or no buffer is set.
        /// </summary>
        private void ApplyPreviewChanges()
        {
            BaseRoof roof = PreviewObject as BaseRoof;
            if (roof != null)
            {
                BaseRoofShape broofShape = theRoofBuffer;
                if (broofShape != null)
                {
                    broofShape.ApplyDataToRoofShape(this);
                    //apply all current data
                    RoofStyleProperties rprops = roof.RoofProps as RoofStyleProperties;
                    rprops.RoofSections.Clear();
                    IIBaseObjectEnumerator baseEnum = broofShape.FindChildren(typeof(BaseRoofSection), false).GetEnumerator();
                    try
                    {
                        while (baseEnum.MoveNext())
                        {
                            BaseRoofSection brs = (BaseRoofSection)baseEnum.Current;
                            int aa = rprops.RoofSections.Add(brs.SectionProperties.Data);
                        }
                    }
                    finally
                    {
                        IDisposable disp = baseEnum as IDisposable;
                        if (disp != null) disp.Dispose();
                    }
                    roof.Rebuild();
                }
            }
        }

        /// <summary>
        /// Builds a fresh preview and replaces the scene contents with its visualization. Any
        /// exception is logged with its stack trace and swallowed.
        /// </summary>
        public void CreatePreviewObject()
        {
            try
            {
                BaseRoof roof = CreateBaseRoofAndApplyValues();

                this.Preview3D.Scene.ClearScene();
                this.Preview3D.Scene.AddObject(roof.CreateVisualizationObject());
                this.Preview3D.ShowAll();
            }
            catch (Exception e)
            {
                Brivelin.PrilaZo.Logging.Log(
                   null,
                   e.StackTrace,
                   CyUtil.LoggingType.Error);
            }
        }
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            try
            {
                if (this.Preview3D != null)
                {
                    // Every change reason takes the default branch. The first change builds the
                    // preview and later ones update it in place; the scene is then cleared and
                    // refilled with a new visualization of the roof.
                    switch (eventArgs.Reason)
                    {
                        default:
                            if (this.PreviewObject == null)
                                this.PreviewObject = CreateBaseRoofAndApplyValues();
                            else
                                ApplyPreviewChanges();

                            BaseRoof roof = PreviewObject as BaseRoof;

                            if (roof != null)
                            {
                                this.Preview3D.Scene.ClearScene();
                                this.Preview3D.Scene.AddObject(roof.CreateVisualizationObject());
                                this.Preview3D.Refresh();
                            }

                            break;
                    }
                }
            }
            catch (Exception e)
            {
                Brivelin.PrilaZo.Logging.Log(
                   null,
                   e.StackTrace,
                   CyUtil.LoggingType.Error);
            }
        }
        #endregion
        
        /// <summary>
        /// Only the section cache is cleared; the roof buffer and the flags stay as they are.
        /// </summary>
        public void ClearBuffer()
        {
            theSectionList = null;
           
        }

        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool result = base.ReadDefaults(eventArgs);
            CyConfigCategory cat = eventArgs.ConfigCategory;
            return result;
        }

        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Raises an insert event with eCheckObjectType for the dialog page before the base
            // writes its defaults.
            AECEvents.FireOnInsertBaseObject(this, new AECEventArgs(eventArgs.DialogPage, eAECEventArgsDescription.eCheckObjectType));
            bool result = base.WriteDefaults(eventArgs);
            CyConfigCategory cat = eventArgs.ConfigCategory;
            return result;
        }

        /// <summary>
        /// sets the current roof buffer
        /// </summary>
        public BaseRoofShape TheRoofBuffer
        {
            get { return theRoofBuffer; }
            // Changing the buffer changes where RoofSections reads from, so the cache is dropped.
            set { theRoofBuffer = value; ClearBuffer(); }
        }
        internal bool DialogActive
        {
            get { return theDialogIsActive; }
            // The flag also decides whether RoofSections reads from the buffer or from Parent, so
            // the cache is dropped here too.
            set { theDialogIsActive = value; ClearBuffer(); }
        }
        public Section DefaultSection
        {
            get { return base.DefaultSection as Section; }
            set { base.DefaultSection = value; }
        }

        public bool IsFreeTimberWork { get { return isFreeTimberWork; } set { isFreeTimberWork = value; } }

        private bool isFreeTimberWork ;

        /// <summary>
        /// Holds IsMGEFlags bits; 0 means no flag is set.
        /// </summary>
        private int isMergeGroupElement = 0;

        /// <summary>
        /// Flags of IsMergeGroupElement: Cutter marks a roof of a merge group that only cuts the
        /// others and adds no solid of its own.
        /// </summary>
        [Flags]
        public enum IsMGEFlags
        {
            Cutter = 1
        }

        public int IsMergeGroupElement { get { return isMergeGroupElement; } set { isMergeGroupElement = value; } }

        /// <summary>
        /// Fills the cache only when it is empty. Sections come from the roof buffer only while the
        /// dialog is active and a buffer exists; otherwise they come from Parent, if Parent is a
        /// BaseRoofShape. An empty result leaves the cache empty, so the next read scans the
        /// children again.
        /// </summary>
        public override RoofSectionList RoofSections
        {
            get
            {
                if (theSectionList == null) theSectionList = new RoofSectionList();
                if (theSectionList.Count < 1)
                {
                    BaseRoofShape chapeau = null;
                    if (null != theRoofBuffer && theDialogIsActive) chapeau = theRoofBuffer;
                    else chapeau = this.Parent as BaseRoofShape;
                    if (null != chapeau)
                    {
                        BaseObjectCollList list = chapeau.FindChildren(typeof(BaseRoofSection), false);
                        int pos = 0;
                        IIBaseObjectEnumerator ie = list.GetEnumerator();
                        try
                        {
                            while (ie.MoveNext())
                            {
                                BaseRoofSection section = (BaseRoofSection)ie.Current;
                                // FillSectionData rewrites the section data, so ParentObject is
                                // saved before the call and put back after it. BaseObjectReference
                                // is then set to the section's ObjectGuid, so each list entry
                                // points back to its element.
                                Brivelin.CyCore.BaseObject pO = section.SectionProperties.Data.ParentObject;
                                section.FillSectionData(section.SectionProperties.Data);
                                section.SectionProperties.Data.ParentObject = pO;
                                section.SectionProperties.Data.BaseObjectReference = section.ObjectGuid;
                                int apos = theSectionList.Add(section.SectionProperties.Data);
                                pos++;
                            }
                        }
                        finally
                        {
                            IDisposable disp = ie as IDisposable;
                            if (disp != null) disp.Dispose();
                        }

                    }
                }
                return theSectionList;
            }
        }


        /// <summary>
        /// allows reassigning this dialogdataobject to another element as data element.
        /// </summary>
        /// <param name="sender">current sender</param>
        /// <param name="roof">roof element to assign this dialog data object</param>
        /// <returns>Returns a boolean whether the reassigning was successful or not.</returns>
        public virtual bool ChangeRoof(object sender, BaseRoofShape roof)
        {
            // Throws on every call.
            throw new Exception("Do not call ChangeRoof -> outdated.");
        }


        /// <summary>
        /// Makes the base JustifyRoofSections reachable from inside this assembly.
        /// </summary>
        internal void JustifyRoofSections()
        {
            base.JustifyRoofSections();
        }
    }
}
