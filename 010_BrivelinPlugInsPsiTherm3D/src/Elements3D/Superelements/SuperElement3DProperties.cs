/*
 * Stores the settings of a 3D superelement: the 2D fill type, drawing priority, flags for hole,
 * window and ground contact, an isotropic or orthotropic thermal conductivity, and the material
 * list. Serialization uses one key per field. On reading, every value is optional, so a missing
 * key keeps the field default. The material is the first entry of Materials or a default material,
 * and the LambdaMaterial properties read conductivity from it. Creating default materials can
 * overwrite lambda. The dialog hooks report whether a configuration category was supplied, add
 * default materials when the list is empty, and fire page events.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.AECPlus.Elements;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.MeltaBex.Public;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements
{
    [Serializable]
    public class SuperElement3DProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider 
    {
        private Filled2DType filled2DType;
        private FillProperties fillProps;
        /// <summary>
        /// The default of -1 is kept until a caller sets a priority. It is also copied by
        /// CopyFieldsTo but not serialized.
        /// </summary>
        private int drawingPriority = -1;
        private bool isHole;
        private bool isWindow4108;
        /// <summary>
        /// All three conductivities default to 0.04. These are also the values left in place when a
        /// stream lacks their keys.
        /// </summary>
        private double lambda = 0.04;
        private double lambdaY = 0.04;
        private double lambdaZ = 0.04;
        private bool isOrthotropic;
        private bool isSoleOnEarth;

        #region Construction and Destruction
        public SuperElement3DProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            filled2DType = Filled2DType.Polygon; // Globale Einstellung fuer Fuell-Eigenschaften auf Polygon
            fillProps = null;
        }

        /// <summary>
        /// The base copy runs first, then the own fields are copied. fillProps is not carried over
        /// and stays null.
        /// </summary>
        public SuperElement3DProperties(SuperElement3DProperties source)
            : base(source)
        {
            fillProps = null;
            source.CopyFieldsTo(this);
        }

        protected SuperElement3DProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Every key is read in its own try block, so a missing entry only keeps that field's
            // default. For filled2DType, the fallback is set to Polygon explicitly.
            try
            {
                filled2DType = (Filled2DType) info.GetValue( A.CLL.L(46503), typeof( Filled2DType)); 
            }
            catch 
            {
                filled2DType = Filled2DType.Polygon;
            }

            try
            {
                this.isHole = (bool) info.GetValue( A.CLL.L(46528), typeof( bool)); 
            }
            catch 
            {
            }

            try
            {
                this.isWindow4108 = (bool) info.GetValue( A.CLL.L(46571), typeof( bool)); 
            }
            catch 
            {
            }

            try
            {
                lambda = (double) info.GetValue( A.CLL.L(18910), typeof( double)); 
            }
            catch 
            {
            }

            // lambdaY and lambdaZ share one try block. If the Y key is missing, Z is not read
            // either. If only Z is missing, the read Y value is kept.
            try
            {
                lambdaY = (double) info.GetValue( A.CLL.L(46541), typeof( double));
                lambdaZ = (double) info.GetValue( A.CLL.L(46556), typeof( double));
            }
            catch 
            {
            }

            try
            {
                this.isSoleOnEarth = (bool) info.GetValue( A.CLL.L(46596), typeof( bool)); 
            }
            catch 
            {
            }

            try
            {
                this.isOrthotropic = (bool) info.GetValue(A.CLL.L(46623), typeof( bool)); 
            }
            catch 
            {
            }
        }
        #endregion CONSTRUCTION AND DESTRUCTION

        #region Properties
        public Filled2DType Filled2DType
        {
            get { return filled2DType; }
            set { filled2DType = value; }
        }

        /// <summary>
        /// Reads the fill from the material's schematic representation, not from the fillProps
        /// field. The cast fails when Material does not implement IMaterialInfo.
        /// </summary>
        public FillProperties FillProps
        {
            get { return ((IMaterialInfo)Material).FillStyleSchematicRep; }
        }

        public int DrawingPriority
        {
            get { return drawingPriority; }
            set { drawingPriority = value; }
        }

        [AssignableProperty(typeof(ResourceHelper), "strAsHole", AssignablePropertyType.Checkbox)]
        public bool IsHole
        {
            get { return isHole; }
            set { isHole = value; }
        }

        [AssignableProperty(typeof(ResourceHelper), "strWindosAsDIN4108", AssignablePropertyType.Checkbox)]
        public bool IsWindow4108
        {
            get { return isWindow4108; }
            set { isWindow4108 = value; }
        }

        /// <summary>
        /// Falls back to AECMaterial.Default when the list is empty. The material list itself is
        /// left unchanged.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strMaterial", AssignablePropertyType.Edit)]
        public IAECMaterial Material
        {
            get
            {
                if (Materials.Count > 0)
                {
                    return Materials[0];
                }
                else
                {
                    return AECMaterial.Default;
                }
            }
        }

        public double Lambda
        {
            get { return lambda; }
            set { lambda = value; }
        }

        public double LambdaY
        {
            get { return lambdaY; }
            set { lambdaY = value; }
        }

        public double LambdaZ
        {
            get { return lambdaZ; }
            set { lambdaZ = value; }
        }

        public bool IsOrthotropic
        {
            get { return isOrthotropic; }
            set { isOrthotropic = value; }
        }

        public bool IsSoleOnEarth
        {
            get { return isSoleOnEarth; }
            set { isSoleOnEarth = value; }
        }
        #endregion Properties

        #region Operations
        /// <summary>
        /// A pending fillProps value is copied into the material's schematic fill and then dropped.
        /// This happens before the base finishes deserialization.
        /// </summary>
        public override void OnDeserializationFinished()
        {
            if (fillProps != null && Material != null)
            {
                ((IMaterialInfo)Material).FillStyleSchematicRep.CopyValuesFrom(fillProps);
                fillProps = null;
            }
            base.OnDeserializationFinished();
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // These keys must match the ones read in the deserialization constructor.
            // drawingPriority is not written, so a read object starts again at -1.
            info.AddValue( A.CLL.L(46503), filled2DType);
            info.AddValue( A.CLL.L(46528), isHole);
            info.AddValue( A.CLL.L(18910), lambda);
            info.AddValue( A.CLL.L(46541), lambdaY);
            info.AddValue( A.CLL.L(46556), lambdaZ);
            info.AddValue( A.CLL.L(46571), isWindow4108);
            info.AddValue( A.CLL.L(46596), isSoleOnEarth);
            info.AddValue(A.CLL.L(46623), isOrthotropic);
        }

        public override object Clone()
        {
            return new SuperElement3DProperties(this);
        }

        public override void CreateDefaultMaterials()
        {
            // Existing materials have their visual materials disposed before the list is cleared,
            // then one default material is created by category name.
            if (Materials != null)
            {
                if (Materials.Count > 0)
                {
                    Materials.DisposeVisuMaterials();
                    Materials.Clear();
                }
            }

            string name = AECManager.MaterialDatabase.GetDefaultMaterialName( A.CLL.L(39639));
            AECMaterial newMaterial = AECManager.MaterialDatabase.CreateMaterial(name, false, true);
            if (newMaterial != null)
            {
                int index = Materials.Add(newMaterial);
                // lambda is taken over only for isotropic settings and a conductivity above 1e-6.
                // A material reporting 0 leaves lambda at its previous value, for example 0.04.
                if (!isOrthotropic)
                {
                    if (newMaterial.ThermalConductivity > 1e-6)
                        lambda = newMaterial.ThermalConductivity;
                }
            }
        }

        private void CopyFieldsTo(SuperElement3DProperties target)
        {
            target.filled2DType = filled2DType;
            target.drawingPriority = drawingPriority;
            target.isHole = isHole;
            target.lambda = lambda;
            target.lambdaY = lambdaY;
            target.lambdaZ = lambdaZ;
            target.isWindow4108 = isWindow4108;
            target.isSoleOnEarth = isSoleOnEarth;
            target.isOrthotropic = isOrthotropic;
        }

        /// <summary>
        /// Copies this object into destination despite the variable name sourceData. A null
        /// destination throws, and copying to itself does nothing. Any type other than
        /// SuperElement3DProperties throws before the base copy runs.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException((A.CLL.L(17534)));
            if (destination == this)
                return;

            SuperElement3DProperties sourceData = destination as SuperElement3DProperties;
            if (sourceData == null)
                throw new BaseArgumentException(A.CLL.L(46650), A.CLL.L(17534));
            base.CopyValuesTo(destination);

            // weitere Eigenschaften
            this.CopyFieldsTo(sourceData);
        }

        #region RECOMPILE
        public override void OnReconstructReferences()
        {
            try
            {                
                // Failures in the base reconstruction are logged and swallowed, so loading
                // continues.
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion RECOMPILE

        #region DIALOG
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // The same event arguments go to the adding and the added event, and the method always
            // reports success.
            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
            FireAddingDialogPages(e);
            FireAddedDialogPages(e);
            return true;
        }

        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                bool retValue = false;
                // The result only tells whether a configuration category was supplied. Default
                // materials are still created when the list is empty, whatever the result.
                if (eventArgs.ConfigCategory != null)
                {
                    retValue = true;
                }
                if (Materials.Count == 0)
                {
                    CreateDefaultMaterials();
                }

                return retValue;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory category = eventArgs.ConfigCategory;
                // Nothing is written to the category, and the result is always false.
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
        #endregion DIALOG

        #region MESHING
        /// <summary>
        /// Fixed mesh element size of 0.05. The minimum edge length below is a quarter of it,
        /// 0.0125.
        /// </summary>
        public double GetElemSize()
        {
            return 0.05;
        }

        public double GetMinEdgeLengt()
        {
            return GetElemSize() / 4;
        }

        /// <summary>
        /// The getter reports the material's conductivity while Material is non-null. The setter
        /// writes lambda, so a value set here is only read back when Material is null.
        /// </summary>
        public double LambdaMaterial
        {
            get 
            {
                if (Material != null)
                {
                    return Material.ThermalConductivity; 
                }
                else
                {
                    return lambda;
                }
            }
            set
            {
                lambda = value;
            }
        }

        /// <summary>
        /// When Material is null, the Y and Z getters fall back to lambda, not to lambdaY or
        /// lambdaZ.
        /// </summary>
        public double LambdaMaterialY
        {
            get 
            {
                if (Material != null)
                {
                    return Material.ThermalConductivityY; 
                }
                else
                {
                    return lambda;
                }
            }
        }

        public double LambdaMaterialZ
        {
            get 
            {
                if (Material != null)
                {
                    return Material.ThermalConductivityZ; 
                }
                else
                {
                    return lambda;
                }
            }
        }
        #endregion MESHING
        #endregion Operations
    }
}
