/*
 * Dialog data for window constructions, built on OpeningConstructionProperties with the
 * BaseWindowConstruction type and the WindowConstructions category. Its material list follows a
 * fixed layout, frame at index 0 and glazing at index 1. ReadDefaults, WriteDefaults and
 * CreateDefaultMaterials all rely on that layout when exchanging materials with the user defaults
 * or the material database. For the dialog preview it lazily builds one BaseWindowConstruction and
 * redraws it in the assigned preview scene on each create or update call. The construction file
 * path is stored relative to the category's default paths when possible and resolved back to an
 * absolute path on read.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements;
using Brivelin.PrilaZo.Attributes;
using Brivelin.Preview;
using Brivelin.PrilaZo.IO;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
    [Serializable]
    public class WindowConstructionProperties : OpeningConstructionProperties, ICyDialogPageProvider,
        ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        /// <summary>
        /// Assigned by the host through Preview3D; while it is null, both preview methods do
        /// nothing.
        /// </summary>
        private BrivelinPreview preview3D;
        /// <summary>
        /// Built on the first preview call and then reused, receiving later dialog values through
        /// ApplyDataToObject.
        /// </summary>
        private BaseWindowConstruction previewObject;
        
        /// <summary>
        /// Passes true so the base creates a default construction; the bool overload lets callers
        /// skip that.
        /// </summary>
        public WindowConstructionProperties()
            : base(typeof(BaseWindowConstruction), (int)AECCategoryType.WindowConstructions, true)
        {
        }

        public WindowConstructionProperties(bool createDefaultConstruction) : base(typeof(BaseWindowConstruction),
                                                                                   (int)AECCategoryType.
                                                                                       WindowConstructions,
                                                                                   createDefaultConstruction)
        {}

        // copy constructor
        public WindowConstructionProperties(WindowConstructionProperties source) : base(source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source");
        }

        // Serialization constructor
        protected WindowConstructionProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            if (destination == this)
                return;

            WindowConstructionProperties d = destination as WindowConstructionProperties;
            if (d == null)
                throw new BaseArgumentException("destination is of wrong type", "destination");

            // All copied state lives in the base; the preview fields are not copied, so the
            // destination keeps its own preview.
            base.CopyValuesTo(d);
        }

        #region ICyDialogPageProvider Members

        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Adds no pages itself: it only raises the adding and added events with the same args
            // so subscribers can contribute pages, and it always reports success.
            AddDialogPagesEventArgs ea = new AddDialogPagesEventArgs(args);
            FireAddingDialogPages(ea);

            FireAddedDialogPages(ea);
            
            return true;
        }
        #endregion

        #region ICyDialogDefaultsProvider Members

        //Create AEC default settings
        public override bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            bool res = base.ReadDefaults(eventArgs);
            
            if (res)
            {
                // Looks up the user's stored frame material for this type at variant 0; when none
                // is stored, a new material is created from the database default for "aec_fares".
                // The result is appended, so on an empty list it lands at index 0.
                AECMaterial material = AECManager.UserMaterials[UniqueTypeDescription, 
                                                              0, AECPartType.Frame] as AECMaterial; 

                if (material == null)
                    materials.Add(AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.
                                                                             GetDefaultMaterialName
                                                                             ("aec_fares"),
                                                                             false, true));
                else
                    materials.Add(material);

                // Same lookup for glazing, with "aec_fare_raak" as the fallback; appended after
                // the frame, it becomes index 1.
                material = AECManager.UserMaterials[UniqueTypeDescription, 0, AECPartType.Glazing] as AECMaterial;
                if (material == null)
                    materials.Add(AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName
                                                                   ("aec_fare_raak"),
                                                               false, true));
                else
                    materials.Add(material);


            }
            // Runs whether or not the base read succeeded, so an empty list is always filled with
            // the frame and glazing defaults.
            if (materials.Count == 0)
                CreateDefaultMaterials();

            // Called on every path, after the material list has its final contents.
            ValidateTexTransformations(-1);
            return res;
        }

        public override bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {

            // Saves materials regardless of the base result: index 0 as the frame entry and index
            // 1 as the glazing entry. With a single material only the frame is written; with an
            // empty list nothing is.
            bool res = base.WriteDefaults(eventArgs);

            if (materials.Count > 0)
                AECManager.UserMaterials.Add(new AECMaterialContainerElement(UniqueTypeDescription,
                                                                             0, AECPartType.Frame,
                                                                             (AECMaterial)(materials[0] as
                                                                                         AECMaterial)));
            if (materials.Count > 1)
                AECManager.UserMaterials.Add(new AECMaterialContainerElement(UniqueTypeDescription,
                                                                             0, AECPartType.Glazing,
                                                                             (AECMaterial)(materials[1] as
                                                                                         AECMaterial)));
            return res;
            
        }

        #endregion
        
        #region ICyDialogPreviewProvider Members

        public BrivelinPreview Preview3D
        {
            get
            {
                return preview3D;
            }
            set
            {
                preview3D = value;
            }
        }

        public object PreviewObject
        {
            get
            {
                return this.previewObject;
            }
        }

        public void CreatePreviewObject()
        {
            if (preview3D != null)
            {
                // A new preview object is built from the base DialogDataObjects facing negative Y;
                // on later calls the current values are applied with no change event. ShowAll is
                // used here, whereas UpdatePreviewObject only refreshes.
                if(previewObject == null)
                    previewObject = new BaseWindowConstruction(null, null, null, Vector3.negativeUnitY, base.DialogDataObjects, true);
                else
                    previewObject.ApplyDataToObject(this, null);

                // Clearing first leaves the scene holding just the current visualization object
                // instead of accumulating one per call.
                preview3D.Scene.ClearScene();
                preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
                preview3D.ShowAll();
            }
        }

        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            if (preview3D != null)
            {
                // Same flow as CreatePreviewObject, but the change event is passed on to
                // ApplyDataToObject.
                if (previewObject == null)
                    previewObject = new BaseWindowConstruction(null, null, null, Vector3.negativeUnitY, base.DialogDataObjects, true);
                else
                    previewObject.ApplyDataToObject(this, eventArgs);

                preview3D.Scene.ClearScene();
                preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
                preview3D.Refresh();
            }
        }
        
        #endregion

        #region ICyDialogData Members

        public override object Clone()
        {
            return new WindowConstructionProperties(this);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion

        #region OpeningConstructionProperties Members


        /// <summary>
        /// Rebuilds the list from scratch: existing entries have their visualization materials
        /// disposed before removal. Then the database defaults for frame and glazing are added in
        /// that order, giving indices 0 and 1.
        /// </summary>
        public override void CreateDefaultMaterials()
        {
            if(materials.Count > 0)
            {
                materials.DisposeVisuMaterials();
                materials.Clear();
            }

            AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.
                                                                             GetDefaultMaterialName
                                                                             ("aec_fares"),
                                                                             false, true);
            materials.Add(material);

            material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName
                                                               ("aec_fare_raak"),
                                                           false, true);
            int index = materials.Add(material);
        }
               

        public override string ConstructionFile
        {
            //Return the fully qualified path if a category is registered.
            get
            {
                // When the WindowConstructions category is registered, the stored path is resolved
                // against its default paths; otherwise it is returned as stored.
                IFileTypeCategory category = IOManager.IOCategories[AECCategoryType.WindowConstructions];
                if(category != null)
                    return category.DefaultPaths.GetAbsolutePath(constructionFile);
                
                return constructionFile;
            }
            set
            {
                //Convert the path to project relative if it is fully qualified.
                if (File.Exists(value))
                {
                    // Only a path naming an existing file is converted; a missing file or an
                    // unregistered category stores the value unchanged.
                    IFileTypeCategory category = IOManager.IOCategories[AECCategoryType.WindowConstructions];
                    if (category != null)
                    {
                        // If no relative form is found, the given path is kept, so a failed
                        // conversion falls back to the value as passed.
                        if((constructionFile = category.DefaultPaths.GetRelativePath(value)) == null)
                            constructionFile = value;
                    }
                    else
                        constructionFile = value;
                }
                else
                    constructionFile = value;
            }
        }

        /// <summary>
        /// Returns the live list rather than a copy, so edits through this property change the
        /// construction's materials directly.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strWindowMaterials", AssignablePropertyType.AECMaterialList)]
        public AECMaterialList WindowMaterials
        {
            get
            {
                return materials;
            }
        }

        #endregion
    }
}
