using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
	/// <summary>
	/// Summary description for SuperElementBaseProperties.
	/// </summary>
	[Serializable]
	public class SuperElementBaseProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Contains information regarding the superElements
		/// </summary>
		/// <param name="baseObjectType">Via "Type" the object has polymorphous behaviour</param>
		/// <param name="subType">Object state changeable by inner logic movement(your algorithm)</param>
		public SuperElementBaseProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{

			// A new element starts with no filling.
			filled2DType = Filled2DType.NoFilling;
			fillProps = null;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SuperElementBaseProperties"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public SuperElementBaseProperties(SuperElementBaseProperties source) : base(source)
		{
			// Fill properties come only from older documents, so a copy starts without them.
			fillProps = null;
			CopyValuesImplementation(this, source);

		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SuperElementBaseProperties"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected SuperElementBaseProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Each value is read on its own so that documents missing a key still load.
			try
			{
				filled2DType = (Filled2DType)info.GetValue("filled2DType", typeof(Filled2DType));
			}
			catch
			{
				// When a key is missing, filled2DType falls back to no filling and meshDensity to
				// tenuous.
				filled2DType = Filled2DType.NoFilling;
			}
			try
			{
				fillProps = (FillProperties)info.GetValue("fillProps", typeof(FillProperties));
			}
			catch
			{
				fillProps = null;
			}
			try
			{
				meshDensity = (eSuperEleMeshDensity)info.GetValue("meshDensity", typeof(eSuperEleMeshDensity));
			}
			catch
			{
				meshDensity = eSuperEleMeshDensity.tenuous;
			}			
			try
			{
				// When these keys are missing, the field keeps the value from its initializer.
				isHole = (bool)info.GetValue("isHole", typeof(Boolean));
			}
			catch 
			{
			}
			try
			{
				isWindow4108 = (bool)info.GetValue("isWindow4108", typeof(Boolean));
			}
			catch 
			{
			}
			try
			{
				lambda = (double)info.GetValue("lambda", typeof(double));
			}			
			catch 
			{
			}			
			try
			{
				lambdaY = (double)info.GetValue("lambdaY", typeof(double));
			}			
			catch 
			{
			}
			try
			{
				isSoleOnEarth = (bool)info.GetValue("isSoleOnEarth", typeof(Boolean));
			}
			catch 
			{
			}
			try
			{
				isOrthotropic = (bool)info.GetValue("isOrthotropic", typeof(Boolean));
			}
			catch 
			{
			}
			try
			{
				isModule = (bool)info.GetValue("isModule", typeof(Boolean));
			}
			catch 
			{
			}
			try
			{
				// A missing list is replaced by an empty one, so later code can count and loop
				// over it without a null check.
				fixELements = (List<FemEleCoords>)info.GetValue("fixELements", typeof(List<FemEleCoords>));
			}
			catch 
			{
				fixELements = new List<FemEleCoords>();
			}
			try
			{
				maxElementSize = (double)info.GetValue("maxElementSize", typeof(double));
			}
			catch 
			{
			}

		}

		/// <summary>
		/// The filled 2D type.
		/// </summary>
		private Filled2DType filled2DType;

		/// <summary>
		/// Fill properties read from older documents.
		/// </summary>
		private FillProperties fillProps;

		/// <summary>
		/// Gets the filled2 D type.
		/// </summary>
		/// <value>The type of the filled2 D.</value>
		public Filled2DType Filled2DType
		{
			get { return filled2DType; }
			set { filled2DType = value; }
		}

		/// <summary>
		/// Gets the fill props.
		/// </summary>
		/// <value>The fill props.</value>
		public FillProperties FillProps
		{
			get
			{
				// Fill comes from the material's schematic style, not from the fillProps field.
				return Material.FillStyleSchematicRep;
			}
		}

		/// <summary>
		/// Drawing priority.
		/// </summary>
		private int drawingPriority = 7;

		/// <summary>
		/// Gets or sets the drawing priority.
		/// </summary>
		/// <value>The drawing priority.</value>
		public int DrawingPriority
		{
			get { return drawingPriority; }
			set { drawingPriority = value; }
		}

		/// <summary>
		/// Represents the meshDensity enum.
		/// </summary>
		private eSuperEleMeshDensity meshDensity = eSuperEleMeshDensity.tenuous;

        /// <summary>
        /// Gets or sets the mesh density.
        /// </summary>
        /// <value>The mesh density.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strMeshDensity", AssignablePropertyType.Enum)]
        public eSuperEleMeshDensity MeshDensity
		{
			get { return meshDensity; }
			set 
			{ 
				meshDensity = value;
			}
		}		
		/// <summary>
		/// Is this element a hole?
		/// </summary>
		private bool isHole = false;

        /// <summary>
        /// Gets/sets the IsHole-property.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strAsHole", AssignablePropertyType.Enum)]
        public virtual bool IsHole
		{
			get { return isHole; }
			set { isHole = value; }
		}
		/// <summary>
		/// Is this element a window according to DIN 4108?
		/// </summary>
		private bool isWindow4108 = false;

        /// <summary>
        /// Gets/sets the IsWindow4108-property.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strWindosAsDIN4108", AssignablePropertyType.Enum)]
        public bool IsWindow4108
		{
			// A module also counts as a window, even when isWindow4108 is false.
			get { return isWindow4108 || isModule; }
			set { isWindow4108 = value; }
		}


		/// <summary>
		/// Gets/sets the material.
		/// </summary>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strMaterial", AssignablePropertyType.Object)]
		public IAECMaterial Material
		{
			get
			{
				if (Materials.Count > 0)
				{
					// Only the first material is used; with none, the shared default material is
					// returned.
					return Materials[0];
				}
				return AECMaterial.Default;
			}
		}

		/// <summary>
		/// Index of the material in the documents material list
		/// </summary>
		private int materialIndex = -1;

		/// <summary>
		/// Gets/sets the material-index.
		/// </summary>
		public int MaterialIndex
		{
			get { return materialIndex; }
			set { materialIndex = value; }
		}

		/// <summary>
		/// thermal conductivity
		/// </summary>
		private double lambda = 0.04;

		/// <summary>
		/// Gets/Sets the Lambda-property.
		/// </summary>
		public double Lambda
		{
			get { return lambda; }
			set { lambda = value; }
		}
		/// <summary>
		/// thermal conductivity of the second direction in case of orthotropic material
		/// </summary>
		private double lambdaY = 0.04;

		/// <summary>
		/// Gets/Sets the LambdaY-property.
		/// </summary>
		public double LambdaY
		{
			get { return lambdaY; }
			set { lambdaY = value; }
		}

		/// <summary>
		/// Is the material orthotropic?
		/// </summary>
		private bool isOrthotropic;

        /// <summary>
        /// Gets or sets a value indicating whether this instance is orthotropic.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is orthotropic; otherwise, <c>false</c>.
        /// </value>
        public bool IsOrthotropic
        {
            get { return isOrthotropic; }
            set { isOrthotropic = value; }
        }

		/// <summary>
		/// Is this element a sole on the earth?
		/// </summary>
		private bool isSoleOnEarth;

        /// <summary>
        /// Gets or sets a value indicating whether this instance is sole on the earth.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is sole on the earth; otherwise, <c>false</c>.
        /// </value>
        public bool IsSoleOnEarth
        {
            get { return isSoleOnEarth; }
            set { isSoleOnEarth = value; }
        }

		/// <summary>
		/// Is this element a module?
		/// </summary>
		private bool isModule;

        /// <summary>
        /// Gets or sets a value indicating whether this instance is module.
        /// </summary>
        /// <value><c>true</c> if this instance is module; otherwise, <c>false</c>.</value>
        public bool IsModule
        {
            get
            {
                return isModule;
            }
            set
            {
                isModule = value;
            }
        }

		/// <summary>
		/// Fixed finite elements given by their coordinates.
		/// </summary>
		private List<FemEleCoords> fixELements = new List<FemEleCoords>();

        /// <summary>
        /// Gets/Sets the fix elements.
        /// </summary>
        /// <value>The fix elements.</value>
        public List<FemEleCoords> FixElements
		{
			get { return fixELements; }
			set { fixELements = value; }
		}

		/// <summary>
		/// Maximal element size.
		/// </summary>
		private double maxElementSize;

        /// <summary>
        /// Gets/Sets the MaxElementSize-property.
        /// </summary>
        /// <value>The size of the max element.</value>
        public double MaxElementSize
		{
			get { return maxElementSize; }
			set { maxElementSize = value; }
		}

		/// <summary>
		/// Happens after deserialization is finished.
		/// </summary>
		public override void OnDeserializationFinished()
		{
			// Fill settings from older documents are moved onto the material once, then cleared,
			// so this is not repeated.
			if (fillProps != null)
			{
				if (Material != null)
				{
					Material.FillStyleSchematicRep.CopyValuesFrom(fillProps);
					fillProps = null;
				}
			}

			base.OnDeserializationFinished();
		}

		/// <summary>
		/// Sets the object's properties into a serialization info-object.
		/// </summary>
		/// <param name="info">Serialization info.</param>
		/// <param name="context">Serializationcontext.</param>
		/// <remarks>For look-up-tables all look-ups will be serialized</remarks>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("filled2DType", filled2DType);
			info.AddValue("meshDensity", meshDensity);
			info.AddValue("isHole", isHole);
			info.AddValue("lambda", lambda);
			info.AddValue("lambdaY", lambdaY);
			info.AddValue("isWindow4108", isWindow4108);
			info.AddValue("isSoleOnEarth", isSoleOnEarth);
			info.AddValue("isOrthotropic", isOrthotropic);
			info.AddValue("isModule", isModule);
			// The list is stored as is; it must stay serializable, like FemEleCoords.
			info.AddValue("fixELements", fixELements);
			info.AddValue("maxElementSize", maxElementSize);
		}

		/// <summary>
		/// Creates a clone of this object.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			return new SuperElementBaseProperties(this);
		}

		/// <summary>
		/// Replaces the materials by the default material and takes over its thermal conductivity.
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			if (Materials != null)
			{
				if (Materials.Count > 0)
				{
					// Old materials are disposed before clearing, so their visual resources are
					// released.
					Materials.DisposeVisuMaterials();
					Materials.Clear();
				}
			}
			AECMaterial cAECMaterial =
				AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("AECGenericMaterial"), false, true);
			if (cAECMaterial != null)
			{
				Materials.Add(cAECMaterial);
				// Lambda is taken over only when the conductivity is above 1e-6, so zero or unset
				// values keep the current lambda.
				if (cAECMaterial.ThermalConductivity > 1e-6)
				{
					lambda = cAECMaterial.ThermalConductivity;
				}
			}
		}

		/// <summary>
		/// Copy values from one object to another.<br/>
		/// <b>Notation</b><br/>
		///L indicate the destination object<br/>
		///M indicate the source object<br/>
		/// </summary>
		/// <param name="L">The Destination Object</param>
		/// <param name="M">The Source Object</param>
		private void CopyValuesImplementation(SuperElementBaseProperties L, SuperElementBaseProperties M)
		{
			L.filled2DType = M.filled2DType;
			L.meshDensity = M.meshDensity;
			L.drawingPriority = M.drawingPriority;
			L.isHole = M.isHole;
			L.lambda = M.lambda;
			L.lambdaY = M.lambdaY;
			L.isWindow4108 = M.isWindow4108;
			L.isSoleOnEarth = M.isSoleOnEarth;
			L.isOrthotropic = M.isOrthotropic;
			L.isModule = M.isModule;
			L.maxElementSize = M.maxElementSize;
            // The list is cleared first and then filled with deep copies, so source and
            // destination never share FemEleCoords instances.
            L.fixELements.Clear();
		    if (M.fixELements != null)
		    {
		        foreach (FemEleCoords coords in M.fixELements)
		        {
		            L.fixELements.Add(new FemEleCoords(coords));
		        }
		    }
		}

		/// <summary>
		/// Copies the values to.
		/// </summary>
		/// <param name="destination">The destination.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw (new BaseArgumentNullException("destination"));
			}

			// Copying onto itself would clear the fixed-element list before it is read.
			if (destination == this)
			{	// Don't copy in case the both Objects are the same instance
				return;
			}
			// A destination of a different type yields null and is rejected by the null check.
			SuperElementBaseProperties dest = destination as SuperElementBaseProperties;
			if (dest == null)
			{
				throw (new BaseArgumentException("invalidArgTypeOrNoBaseObject", "destination"));
			}

			base.CopyValuesTo(destination);

			CopyValuesImplementation(dest, this);

		}

		/// <summary>
		/// Method is called by BaseObject::OnCreate(bool viewSpecific) after
		/// base object has been inserted into document (Document::InsertBaseObject(BaseObject objRef)).
		/// </summary>
		/// <remarks>Should be overloaded in derived class by necessary actions.</remarks>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences();
			}
			catch (Exception e)
			{
				// Reference errors are logged instead of thrown, so one bad entry does not stop
				// document loading.
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		#region ICyDialogPageProvider Members

		/// <summary>
		/// Adds the dialog pages.
		/// </summary>
		/// <param name="args">The <see cref="Brivelin.CyGUI.Base.CyDialogPageArgs"/> instance containing the event data.</param>
		/// <returns></returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);

			FireAddedDialogPages(eventArgs);

			return true;
		}

		#endregion

		#region ICyDialogDefaultsProvider Methods

		/// <summary>
		/// Reads the defaults.
		/// </summary>
		/// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"/> instance containing the event data.</param>
		/// <returns></returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool needToWriteDefaults = false;
				if (eventArgs.ConfigCategory != null)
				{
					// Defaults are written back only when a config category is present.
					needToWriteDefaults = true;
				}
				if (Materials.Count == 0)
				{
					// Without a material, the default one is created, and this may also overwrite
					// lambda.
					CreateDefaultMaterials();
				}
				return needToWriteDefaults;

			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Writes the defaults.
		/// </summary>
		/// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"/> instance containing the event data.</param>
		/// <returns></returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory configCat = eventArgs.ConfigCategory;

				// Always false; the config category is fetched but nothing is written.
				return false;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		}


        /// <summary>
        /// Transforms the fix elements and reverts them if their orientation has become negative.
        /// </summary>
        /// <param name="m">The transformation matrix.</param>
        /// <returns><c>true</c> if the fix elements were reverted; otherwise, <c>false</c>.</returns>
        public bool FixElementsTransform(Matrix4 m)
        {
            bool swaped = false;
            if (fixELements.Count > 0)
            {
                foreach (FemEleCoords fixE in fixELements)
                {
                    foreach (Vector2 point in fixE.Coords)
                    {
                        // Points are changed in place, so every holder of these Vector2 objects
                        // sees the new values.
                        point.Transform(m);
                    }
                }

                // if area of polygon with points FixElements[0].Coords is negativ then swap
                if (FixElements[0].Coords.Length >= 3)
                {
                    Poly2 testPoly = new Poly2();
                    for (int i = 0; i < FixElements[0].Coords.Length; i++)
                    {
                        // Points are scaled by 1000 so the 1e-6 threshold applies to a larger
                        // area; for example, a 1 mm square becomes 1 unit².
                        bool dummy = testPoly.AddPoint(FixElements[0].Coords[i] * 1000.0);
                    }

                    // A near-zero area counts as negative too, so a degenerate first element also
                    // triggers the reversal.
                    if (testPoly.SignedArea < 1e-6)
                    {
                        foreach (FemEleCoords fixE in fixELements)
                        {
                            // Reversing the point order brings back positive orientation after a
                            // mirroring transformation.
                            fixE.Revert();
                        }
                        swaped = true;
                    }
                }
            }
            return swaped;
        }

        /// <summary>
        /// Gets the size from fix element.
        /// </summary>
        /// <returns></returns>
        public double GetSizeFromFixElement()
        {
            double maxLength = 0;
            if (fixELements != null)
            {
                foreach (FemEleCoords fixE in fixELements)
                {
                    // Elements with fewer than three points are skipped.
                    if (fixE.Coords.Length >= 3)
                    {
                        for (int i = 0; i < fixE.Coords.Length; i++)
                        {
                            // The modulo closes the polygon, so the last point is measured against
                            // the first.
                            int j = (i+1)%fixE.Coords.Length;
                            maxLength = Math.Max(maxLength, fixE.Coords[i].GetDistanceTo(fixE.Coords[j]));
                        }
                    }
                }
            }
            // The result is at least 0.01, even with no usable fixed elements.
            return Math.Max(0.01, maxLength);
        }

        /// <summary>
        /// Gets the elem size.
        /// </summary>
        /// <returns></returns>
        public double GetElemSize()
        {
            double elSize = 0.04;
            
            // Modules use sizes 20 to 50 times smaller than other elements; for example, at middle
            // density the size is 0.004 instead of 0.08.
            if (IsModule)
            {
                // Densities not listed here keep the starting size of 0.04.
                switch(meshDensity)
                {
                    case eSuperEleMeshDensity.veryTenuous:
                        elSize = 0.001;
                        break;
                    case eSuperEleMeshDensity.tenuous:
                        elSize = 0.002;
                        break;
                    case eSuperEleMeshDensity.middle:
                        elSize = 0.004;
                        break;
                    case eSuperEleMeshDensity.gross:
                        elSize = 0.008;
                        break;
                }
            }
            else
            {
                switch (meshDensity)
                {
                    case eSuperEleMeshDensity.veryTenuous:
                        elSize = 0.02;
                        break;
                    case eSuperEleMeshDensity.tenuous:
                        elSize = 0.04;
                        break;
                    case eSuperEleMeshDensity.middle:
                        elSize = 0.08;
                        break;
                    case eSuperEleMeshDensity.gross:
                        elSize = 0.4;
                        break;
                }
            }
            return elSize;
        }

        /// <summary>
        /// Gets the min edge lengt.
        /// </summary>
        /// <returns></returns>
        public double GetMinEdgeLengt()
        {
            // For example, tenuous density on a non-module gives 0.04 / 4 = 0.01.
            return GetElemSize() / 4d;
        }
        #endregion


        /// <summary>
        /// Gets or sets the lambda material.
        /// </summary>
        /// <value>The lambda material.</value>
        public double LambdaMaterial
        {
            get
            {
                // Material is never null, so the getter returns the material's conductivity, while
                // the setter writes only lambda.
                if (Material != null)
                {
                    return Material.ThermalConductivity;
                }
                return lambda;
            }
            set
            {
                lambda = value;
            }
        }
	}

    /// <summary>
    /// Summary description for FemEleCoords.
    /// </summary>
    [Serializable]
    public class FemEleCoords : ISerializable
    {
        /// <summary>
        /// The coordinates of the element.
        /// </summary>
        private Vector2[] coords;

        /// <summary>  
        /// Initializes a new instance of the <see cref="FemEleCoords"/> class.
        /// </summary>
        /// <param name="coordList">The coord list.</param>
        public FemEleCoords(Poly2 coordList)
        {
            // The array holds the same Vector2 objects as the source poly.
            coords = coordList.Points.ToArray();
        }

        /// <summary>  
        /// Initializes a new instance of the <see cref="FemEleCoords"/> class.
        /// </summary>
        /// <param name="coordList">The coord list.</param>
        public FemEleCoords(List<Vector2> coordList)
        {
            coords = coordList.ToArray();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FemEleCoords"/> class.
        /// </summary>
        /// <param name="src">The SRC.</param>
        public FemEleCoords(FemEleCoords src)
        {
            // A null or empty source leaves coords null, and Revert then fails on it.
            if (src.coords != null)
            {
                if (src.coords.Length > 0)
                {
                    coords = new Vector2[src.coords.Length];
                    for (int i = 0; i < src.coords.Length; i++)
                    {
                        // Each point is copied, so transforming one instance does not move the
                        // other.
                        coords[i] = new Vector2(src.coords[i]);
                    }
                }
            }
        }

        /// <summary>  
        /// Initializes a new instance of the <see cref="FemEleCoords"/> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        protected FemEleCoords(SerializationInfo info, StreamingContext context)
        {
            coords = (Vector2[])info.GetValue("coords", typeof(Vector2[]));
        }

        /// <summary>
        /// Gets/Sets the coords-property.
        /// </summary>
        public Vector2[] Coords
        {
            get { return coords; }
            set { coords = value; }
        }
        /// <summary>  
        /// Gets the object data.
        /// </summary>
        /// <param name="info">SerializationInfo object</param>
        /// <param name="context">StreamingContext object</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("coords", coords);
        }

        /// <summary>
        /// Reverts this instance.
        /// </summary>
        public void Revert()
        {
            Array.Reverse(coords, 0, coords.Length);
        }

    }
}
