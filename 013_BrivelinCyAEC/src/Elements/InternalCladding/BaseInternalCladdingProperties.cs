/*
 * Holds the editable data of an internal cladding element and connects it to the dialog framework.
 * The data is a thickness, one texture transform and a material list, and the dialog support
 * covers a property page, stored defaults and a 3D preview. When the owner is a
 * BaseInternalCladding with a layout, thickness reads and writes go through that layout; otherwise
 * they use the local field. Each constructor adds the texture transform as the first entry of
 * texTransformList, which ReadDefaults and WriteDefaults address as index 0. Defaults are kept in
 * a configuration category plus the user material store, both keyed by UniqueTypeDescription.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.CySolid.Collections;

using Brivelin.MeltaBex.Public;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

using Brivelin.Preview;

using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Materials;

namespace Brivelin.CyAEC.Elements.InternalCladding
{
  [Serializable]
  public class BaseInternalCladdingProperties : AECProperties,
    ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
  {
    /// <summary>
    /// Starts with a thickness of 0.04 and an identity-style new Transform3D registered in a fresh
    /// transform list. Pass false when materials will be filled in later, for example by
    /// ReadDefaults, so no database material is created and then replaced.
    /// </summary>
    public BaseInternalCladdingProperties(bool createDefaultMaterials) 
      : base(typeof(BaseInternalCladding), 0)
    {
      thickness = 0.04;

      textureTransform = new Transform3D();
      texTransformList = new Transform3DList();

      // The transform becomes entry 0 of the list, the slot the defaults methods read and write.
      int inx = texTransformList.Add(textureTransform);

      if (createDefaultMaterials)
        CreateDefaultMaterials();
    }

    /// <summary>
    /// Copy constructor used by Clone. The base constructor receives source before the null check
    /// here runs.
    /// </summary>
    public BaseInternalCladdingProperties(BaseInternalCladdingProperties source)
      : base(source)
    {
      if(source == null)
        throw new BaseArgumentNullException("source", "CyAEC_InternalCladdingProperties(source)");

      // A new Transform3D is built from the source's and added to this instance's own list, the
      // one created by the field initializer.
      textureTransform = new Transform3D(source.textureTransform);

      int inx = texTransformList.Add(textureTransform);

      // Runs after the list holds its entry, so the copied values land on an instance whose
      // transform list is already populated.
      CopyValuesFrom(source);

    }

    #region Deserialization Functionality

    /// <summary>
    /// Reads the keys written by GetObjectData; renaming a key on one side breaks loading of stored
    /// files.
    /// </summary>
    protected BaseInternalCladdingProperties(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      thickness = (double)info.GetValue("Thickness", typeof(double));

      textureTransform = (Transform3D)   info.GetValue("TextureTransform", typeof(Transform3D));

      // texTransformList comes from the field initializer here, so the deserialized transform
      // becomes its first entry.
      int inx = texTransformList.Add(textureTransform);
    }

    #endregion

    #region CyDialogData Contract Implementation

    // this functionality copies all our values into destination
    // (so we can revert values provided through dialogs)
    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
        throw new BaseArgumentNullException("destination");

      // Copying onto itself is a no-op and returns before the base copy runs.
      if (destination as BaseInternalCladdingProperties == this)
        return;

      BaseInternalCladdingProperties dest = destination as BaseInternalCladdingProperties;
      // Any destination that is not this type is rejected with an exception rather than partly
      // copied.
      if (dest == null)
        throw new BaseArgumentException("BaseInternalCladdingProperties is derived from BaseProperties", "destination");

      base.CopyValuesTo(destination);

      dest.thickness = thickness;

      // The raw field is copied, not the Thickness property, so a value held by the parent's
      // layout is not what gets transferred.
      texTransformList.CopyValuesTo(dest.texTransformList);
    }

    #region ICyDialogProvider Members

    /// <summary>
    /// Always reports success. The page is nested under ParentPageNode when the dialog supplies one
    /// and is otherwise added at top level.
    /// </summary>
    public bool AddDialogPages(CyDialogPageArgs args)
    {

      // we simply have one data page
      InternalCladdingPropertiesPage page = new InternalCladdingPropertiesPage();
      page.SetDataReference(this);

      // provide image for our page
      page.TreeImage = ResourceHelper.LoadBitmap(@"Images.InternalCladding");
      page.ListImage = ResourceHelper.LoadBitmap(@"Images.InternalCladding");

      // add the page to the dialog
      if (args.ParentPageNode != null)
        args.ParentPageNode.PageNodes.Add(page);
      else
        args.PageContainer.PageNodes.Add(page);

      return true;
    }

    #endregion

    #region ICyDialogDefaultsProvider members

    /// <summary>
    /// Returns false only when there is no configuration category. Even then, the method ends by
    /// making sure at least one material exists.
    /// </summary>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      bool success = true;

      CyConfigCategory category = eventArgs.ConfigCategory;
      if(category != null)
      {
        CyConfigOption option = category.Options["Thickness"];
        if (option != null)
        {
          if (option.Value != null)
            this.thickness = (double)option.Value;
        }

        // A missing or empty TextureTransform option resets the transform to identity instead of
        // keeping its current matrix.
        option = category.Options["TextureTransform"];
        if (option != null && option.Value != null)
        {
          Matrix4 mat = (Matrix4)option.Value;
          this.texTransformList[0].Matrix = mat;
        }
        else
          this.texTransformList[0].Matrix = Matrix4.identityMatrix;

        // load material
        AECMaterial mat2 = AECManager.UserMaterials[this.UniqueTypeDescription, 0, 0];
        // The user store is tried first under the same key WriteDefaults uses. The database
        // default for "InternalCladding" is the fallback.
        if (mat2 == null)
          mat2 = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("InternalCladding"), false, true);

        // The material read replaces the present one rather than landing behind it.
        if (mat2 != null)
          this.DisposeAndClearMaterials();
        this.materials.Add(mat2);
      }
      else
        success = false;

      // Covers the missing-category path and any path where no material ended up in the list.
      if (this.materials.Count == 0)
        this.CreateDefaultMaterials();

      return success;
    }

    /// <summary>
    /// Returns false without touching the user material store when no category is available;
    /// otherwise it returns whatever PersistChanges reports.
    /// </summary>
    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      CyConfigCategory category = eventArgs.ConfigCategory;
      if(category == null)
        return false ;

      // The raw thickness field is stored, so a thickness owned by the parent layout is not what
      // gets saved.
      CyConfigOption option = category.Options["Thickness", true];
      if (option != null)
        option.Value = this.thickness;

      option = category.Options["TextureTransform", true];
      if (option != null)
        option.Value = this.texTransformList[0].Matrix;


      // Saves the first material, or AECMaterial.Default when the list is empty, under the key
      // ReadDefaults looks up.
      AECManager.UserMaterials.Add(new AECMaterialContainerElement(this.UniqueTypeDescription, 0,0, this.Material as AECMaterial));
      AECManager.UserMaterials.Write();


      return category.Configuration.PersistChanges();
    }

    #endregion

    #endregion

    public override object Clone()
    {
      return new BaseInternalCladdingProperties(this);
    }

    #region Serialization, Cloning and Copying

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);

      info.AddValue("Thickness", thickness);

      info.AddValue("TextureTransform", this.textureTransform);
    }

    #endregion

    #region Derivation
    /// <summary>
    /// Any existing materials have their visualization data disposed before the list is cleared. If
    /// the database returns null, the list stays empty and Material falls back to
    /// AECMaterial.Default.
    /// </summary>
    public override void CreateDefaultMaterials()
    {
      if(materials.Count > 0)
      {
        materials.DisposeVisuMaterials();
        materials.Clear();
      }
      
      AECMaterial mat2 = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("InternalCladding"), false, true);
      if (mat2 != null)
        materials.Add(mat2);
    }
    #endregion

    /// <summary>
    /// Goes through the property so a parent layout is adjusted, then asks the dialog to refresh
    /// its displayed values.
    /// </summary>
    public void OnThicknessChanged(ThicknessChangedEventArgs e)
    {
      this.Thickness = e.Thickness;
      this.FireUpdateDialog(null);
    }

    #region Properties

    /// <summary>
    /// Example: with a parent cladding whose layout reports 0.05 and a field of 0.04, the getter
    /// returns 0.05. With no layout, it returns 0.04.
    /// </summary>
    public double Thickness
    {
      get
      {
        // for back reference

        Brivelin.CyCore.IBaseObject obj = this.Parent as Brivelin.CyCore.IBaseObject;
        if (obj != null)
        {
          if (obj is BaseInternalCladding)
          {
            BaseInternalCladding cladding = obj as BaseInternalCladding;
            if (cladding.Layout != null)
              return cladding.Layout.Thickness;
          }
        }

        return thickness;
      }
      set 
      {
        // for back reference

        Brivelin.CyCore.IBaseObject obj = this.Parent as Brivelin.CyCore.IBaseObject;
        // The layout is adjusted first; the local field is updated afterwards in every case, so it
        // tracks the last value set.
        if (obj != null)
        {
          if (obj is BaseInternalCladding)
          {
            BaseInternalCladding cladding = obj as BaseInternalCladding;
            if (cladding.Layout != null)
              cladding.Layout.AdjustLayout(value);
          }
        }

        thickness = value; 
      }
    }

    public override Transform3DList TextureTransformList
    {
      get{return texTransformList;}
    }

    #region IInternalCladdingMaterial Members

    /// <summary>
    /// Returns the first material, or AECMaterial.Default when the list is empty.
    /// </summary>
    public IAECMaterial Material
    {
      get 
      {
        if (materials.Count > 0)
          return materials[0];
        else
          return AECMaterial.Default;
      }
    }

    #endregion

    #region ICyDialogPreviewProvider Members

    public BrivelinPreview Preview3D
    {
      get
      {
        return this.preview3D;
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
        return previewObject;
      }
    }

    /// <summary>
    /// Does nothing without a preview control. The scene is cleared on every call, and ShowAll is
    /// still called when no preview object could be built.
    /// </summary>
    public void CreatePreviewObject()
    {
      // data used for visualization is created by the Visus classes, so we should ask
      // the visus to create this object

      if (this.preview3D != null)
      {
        BaseInternalCladding inte = null;
        if (this.Parent != null && this.Parent is BaseInternalCladding)
          inte = this.Parent as BaseInternalCladding;

        // The preview instance is built only once, and only when the parent is a
        // BaseInternalCladding.
        if (previewObject == null && inte != null)
        {
          previewObject = new BaseInternalCladding(inte);
          previewObject.ConstructSolidGeometry();

          // apply solids
          // first clear any solids already there
          previewObject.Solids.Clear();
          // The preview's own solids are replaced by a clone of the parent's solid list.
          previewObject.Solids.AddRange(inte.Solids.Clone() as SolidCollList);
        }


        this.preview3D.Scene.ClearScene();

        if (previewObject != null)
        {
          ISceneNode visuObj = previewObject.GetVisualizationObject();

          preview3D.Scene.AddObject(visuObj);
        }

        preview3D.ShowAll();
      }
    }

    /// <summary>
    /// The first call builds the preview object without ConstructSolidGeometry. Later calls push
    /// the changed dialog values into the existing preview object instead.
    /// </summary>
    public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
    {
      if (preview3D != null)
      {
        BaseInternalCladding inte = null;
        if (this.Parent != null && this.Parent is BaseInternalCladding)
          inte = this.Parent as BaseInternalCladding;

        if(previewObject == null)
        {
          if (inte != null)
          {
            previewObject = new BaseInternalCladding(inte);

            // apply solids
            // first clear any solids already there
            previewObject.Solids.Clear();
            previewObject.Solids.AddRange(inte.Solids.Clone() as SolidCollList);
          }
        }
        else
        {
          previewObject.ApplyDataToObject(this, eventArgs);
        }
        
        this.preview3D.Scene.ClearScene();

        if (previewObject != null)
        {
          ISceneNode visuObj = previewObject.GetVisualizationObject();

          preview3D.Scene.AddObject(visuObj);
        }

        // Unlike CreatePreviewObject, this ends with Refresh rather than ShowAll.
        preview3D.Refresh();
      }
    }

    #endregion

    #endregion

    /// <summary>
    /// Backing value used when there is no parent layout; serialization and defaults always use
    /// this field.
    /// </summary>
    private double thickness;
    private Transform3D textureTransform;
    private Brivelin.Preview.BrivelinPreview preview3D;

    /// <summary>
    /// A separate instance built from the parent cladding and reused across preview calls.
    /// </summary>
    private BaseInternalCladding previewObject;

    readonly Brivelin.CyMath.Collections.Transform3DList texTransformList = new Transform3DList();
  }
}
