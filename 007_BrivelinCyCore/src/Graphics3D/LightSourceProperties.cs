/*
 * Holds the editable settings of one light source and moves them between a scene light node
 * (ILightNode), the property dialog, a 3D preview and a serialized form. Values come in from a
 * light node or a serialization stream, are edited through the properties, and go back to a node
 * through CopyValuesTo(ILightNode), which writes only the optional groups that the target node
 * supports. The HasPosition and HasDirection flags decide which dialog page is shown and which
 * translucent helper shape marks the light in the preview. In the preview, either a new light node
 * is built from the Factory name (PreviewIndex below zero) or an existing light is found by index
 * inside the preview node, and dragging the helper shape moves the light position.
 */
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.Preview;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

using System.Windows.Forms;
using System.Drawing.Design;
using System.Runtime.Serialization;
using System;
using System.Drawing;

namespace Brivelin.CyCore.Graphics3D
{
    /// <summary>
    /// The SerializationInfo constructor and GetObjectData must use the same keys and types, so a
    /// field added to one has to be added to the other.
    /// </summary>
    [Serializable()]
    public class LightSourceProperties: BaseProperties, ICyDialogPageProvider,ICyDialogPreviewProvider
    {
        #region ------------------------- static object

        /// <summary>
        /// gets an object equal to an empty (but not null) object
        /// </summary>
        public static readonly LightSourceProperties Empty = new LightSourceProperties();

        #endregion
        #region ------------------------- Object Data fields

        /// <summary>
        /// name and factory start as empty strings and their setters ignore null, so neither is
        /// ever null.
        /// </summary>
        private string name = String.Empty;
        private string factory = String.Empty;
        /// <summary>
        /// Color.Empty has alpha 0; the LightColor getter and setter raise any alpha below 255 to
        /// 255 before the value is used.
        /// </summary>
        private System.Drawing.Color lightColor = Color.Empty;
        private double intensity;
        private double power;
        private Vector3 position = new Vector3();
        /// <summary>
        /// Defaults to the negative z axis, which is also the unrotated direction the spot helper
        /// shape is built along.
        /// </summary>
        private Vector3 direction = new Vector3(0d, 0d, -1d);
        private double cutoffAngle;
        private double cutoffExponent;
        private double constantAttenuation;
        private double linearAttenuation;
        private double quadraticAttenuation;
        private double ambientIntensity;
        private bool enabled;
        private bool hasCone;
        private bool hasDirection;
        private bool hasPosition;
        private bool hasAmbient;
        private bool hasDistanceAttenuation;
        private bool castsShadows;
        /// <summary>
        /// -1 means the preview builds its own light node from factory; zero or more selects the
        /// light at that index in the list extracted from the preview node.
        /// </summary>
        private int previewIndex = -1;
        /// <summary>
        /// Values below 0.01 make the preview draw a sphere sized from the preview node's extents
        /// instead of this radius.
        /// </summary>
        private double radius;
		/// <summary>
		/// 25 is also the value used when deserialized data has no shadow_samples entry.
		/// </summary>
		private int shadowSamples = 25;						// default
		/// <summary>
		/// True is also the value used when deserialized data has no casts_smooth_shadows entry.
		/// </summary>
		private bool castsSmoothShadows = true;				// default

        #endregion
        #region ------------------------- Other fields

        /// <summary>
        /// Offset from the drag pick point to the light position, recorded when a drag begins and
        /// added back on each move so the light keeps its offset from the cursor.
        /// </summary>
        private Vector3 transVec;
        /// <summary>
        /// The preview and dialog state below is not written by GetObjectData, so it is empty after
        /// deserialization.
        /// </summary>
        private BrivelinPreview preview3D;
        /// <summary>
        /// Either created by CreatePreviewObject or taken from externalPreviewNode when Preview3D
        /// is assigned.
        /// </summary>
        private ISceneNode previewNode;
        private ISceneNode externalPreviewNode;
        /// <summary>
        /// The light inside previewNode at previewIndex; looked up once in UpdatePreviewObject and
        /// then reused.
        /// </summary>
        private ILightNode lightNode;
        /// <summary>
        /// Translucent helper shape for the light, removed and rebuilt by the parameterless
        /// preview3D_ObjectMoved.
        /// </summary>
        private ISceneNode lightpreviewNode;
        private bool showLightPreview;

        #endregion
        #region ------------------------- Constructors

        /// <summary>
        /// Constructs a new instance
        /// </summary>
        public LightSourceProperties() : base(null, 0)
        {
        }
        /// <summary>
        /// Constructs a new instance
        /// </summary>
        public LightSourceProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// copies the data from the 'source' object
        /// </summary>
        public LightSourceProperties(LightSourceProperties source) : 
            base(source)
        {
            CopyValuesFrom(source);
        }
        public LightSourceProperties(ILightNode source)
            : base(null, 0)
        {
            // Reads all values, including the factory name, from the node, so they can later be
            // written back to a node of the same factory.
            CopyValuesFrom(source);
        }
        /// <summary> 
        /// Deserializes an _PropertiesBase  instance from the Clipboard format.
        /// </summary>
        public LightSourceProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // SerializationInfo.GetValue throws when a key is missing, so these keys must be
            // present in any stored data.
            this.name = (string) info.GetValue( "Name", typeof( string ) );
            this.factory = (string) info.GetValue( "Factory", typeof( string ) );
            this.enabled = (bool) info.GetValue( "Enabled", typeof( bool ) );
            this.lightColor = (Color) info.GetValue( "LightColor", typeof( Color ) );
            this.intensity = (double) info.GetValue( "Intensity", typeof( double ) );
            this.hasAmbient = (bool) info.GetValue( "HasAmbient", typeof( bool ) );
            this.ambientIntensity = (double) info.GetValue( "AmbientIntensity", typeof( double ) );
            this.hasPosition = (bool) info.GetValue( "HasPosition", typeof( bool ) );
            // position and direction are created by their field initializers before this body
            // runs, so their components can be set directly.
            this.position.x = (double) info.GetValue( "Position_x", typeof( double ) );
            this.position.y = (double) info.GetValue( "Position_y", typeof( double ) );
            this.position.z = (double) info.GetValue( "Position_z", typeof( double ) );
            this.hasDirection = (bool) info.GetValue( "HasDirection", typeof( bool ) );
            this.direction.x = (double) info.GetValue( "Direction_x", typeof( double ) );
            this.direction.y = (double) info.GetValue( "Direction_y", typeof( double ) );
            this.direction.z = (double) info.GetValue( "Direction_z", typeof( double ) );
            this.hasCone = (bool) info.GetValue( "HasCone", typeof( bool ) );
            this.cutoffAngle = (double) info.GetValue( "CutoffAngle", typeof( double ) );
            this.cutoffExponent = (double) info.GetValue( "CutoffExponent", typeof( double ) );
            this.hasDistanceAttenuation = (bool) info.GetValue( "HasDistanceAttenuation", typeof( bool ) );
            this.constantAttenuation = (double) info.GetValue( "ConstantAttenuation", typeof( double ) );
            this.linearAttenuation = (double) info.GetValue( "LinearAttenuation", typeof( double ) );
            this.quadraticAttenuation = (double) info.GetValue( "QuadraticAttenuation", typeof( double ) );
            this.power = (double) info.GetValue( "Power", typeof( double ) );
            this.castsShadows = (bool) info.GetValue( "CastsShadows", typeof( bool ) );
            this.previewIndex = (int) info.GetValue( "PreviewIndex", typeof( int ) );
            // The last three values are read with a default given as the last argument, so data
            // written without these keys still loads with radius 0, 25 samples and smooth shadows
            // on.
            this.radius = Brivelin.PrilaZo.Serialization.Util.Deserialize<double>( info, "light_source_radius", 0.0 );
            this.shadowSamples = Brivelin.PrilaZo.Serialization.Util.Deserialize<int>( info, "shadow_samples", 25 );
            this.castsSmoothShadows = Brivelin.PrilaZo.Serialization.Util.Deserialize<bool>( info, "casts_smooth_shadows", true );
        }

        #endregion
        #region ------------------------- Access to Properties code

        /// <summary>
        /// the Name property
        /// </summary>
        public string Name
        {
            get 
            {
                return this.name;
            }
            set 
            {
                // A null name is ignored and the previous name is kept.
                if(value != null)
                    this.name = value;
            }
        }
        /// <summary>
        /// gets the Factory
        /// </summary>
        public string Factory
        {
            get 
            {
                return this.factory;
            }
            set 
            {
                if(value != null)
                    this.factory = value;
            }
        }
        /// <summary>
        /// the Enabled property
        /// </summary>
        public bool Enabled
        {
            get 
            {
                return this.enabled;
            }
            set 
            {
                this.enabled = value;
            }
        }
        /// <summary>
        /// the LightColor property
        /// </summary>
        public Color LightColor
        {
            get 
            {
                // don't return fully tranparent colors
                if (lightColor.A < 255)
                {
                    // The getter stores the opaque color as well as returning it; Color.Empty, for
                    // example, becomes opaque black (255, 0, 0, 0).
                    lightColor = Color.FromArgb(255, lightColor);
                }
                return lightColor;
            }
            set 
            {
                this.lightColor = value;
                // Applies the same alpha rule on set, so a stored color has alpha 255 once it has
                // been set through this property.
                if (lightColor.A < 255)
                {
                    lightColor = Color.FromArgb(255, lightColor);
                }
            }
        }
        /// <summary>
        /// the Intensity property
        /// </summary>
        public double Intensity
        {
            get 
            {
                return this.intensity;
            }
            set
            {
                this.intensity = value;
            }
        }
        /// <summary>
        /// the HasAmbient property
        /// </summary>
        public bool HasAmbient
        {
            get 
            {
                return this.hasAmbient;
            }
            set
            {
                this.hasAmbient = value;
            }
        }
        /// <summary>
        /// the AmbientIntensity property
        /// </summary>
        public double AmbientIntensity
        {
            get 
            {
                return this.ambientIntensity;
            }
            set
            {
                this.ambientIntensity = value;
            }
        }
        /// <summary>
        /// the HasPosition property
        /// </summary>
        public bool HasPosition
        {
            get 
            {
                return this.hasPosition;
            }
            set
            {
                this.hasPosition = value;
            }
        }
        /// <summary>
        /// the Position property
        /// </summary>
        public Vector3 Position
        {
            get 
            {
                return this.position;
            }
            set 
            {
                // The value is copied into the existing vector, so the getter keeps returning the
                // same internal instance and callers that hold it see later changes; null is
                // ignored.
                if(value != null)
                    this.position.CopyValuesFrom(value);
            }
        }
        /// <summary>
        /// the HasDirection property
        /// </summary>
        public bool HasDirection
        {
            get 
            {
                return this.hasDirection;
            }
            set
            {
                this.hasDirection = value;
            }
        }
        /// <summary>
        /// the Direction property
        /// </summary>
        public Vector3 Direction
        {
            get 
            {
                return this.direction;
            }
            set 
            {
                // Copied component by component like Position; a null value leaves the direction
                // unchanged.
                if(value != null)
                    this.direction.CopyValuesFrom(value);
            }
        }
        /// <summary>
        /// the HasCone property
        /// </summary>
        public bool HasCone
        {
            get 
            {
                return this.hasCone;
            }
            set
            {
                this.hasCone = value;
            }
        }
        /// <summary>
        /// the CutoffAngle property
        /// </summary>
        public double CutoffAngle
        {
            get 
            {
                return this.cutoffAngle;
            }
            set
            {
                this.cutoffAngle = value;
            }
        }
        /// <summary>
        /// the CutoffExponent property
        /// </summary>
        public double CutoffExponent
        {
            get 
            {
                return this.cutoffExponent;
            }
            set
            {
                this.cutoffExponent = value;
            }
        }
        /// <summary>
        /// the HasDistanceAttenuation property
        /// </summary>
        public bool HasDistanceAttenuation
        {
            get 
            {
                return this.hasDistanceAttenuation;
            }
            set
            {
                this.hasDistanceAttenuation = value;
            }
        }
        /// <summary>
        /// the ConstantAttenuation property
        /// </summary>
        public double ConstantAttenuation
        {
            get 
            {
                return this.constantAttenuation;
            }
            set
            {
                this.constantAttenuation = value;
            }
        }
        /// <summary>
        /// the LinearAttenuation property
        /// </summary>
        public double LinearAttenuation
        {
            get 
            {
                return this.linearAttenuation;
            }
            set
            {
                this.linearAttenuation = value;
            }
        }
        /// <summary>
        /// the QuadraticAttenuation property
        /// </summary>
        public double QuadraticAttenuation
        {
            get 
            {
                return this.quadraticAttenuation;
            }
            set
            {
                this.quadraticAttenuation = value;
            }
        }
        /// <summary>
        /// the Power property
        /// </summary>
        public double Power
        {
            get 
            {
                return this.power;
            }
            set
            {
                this.power = value;
            }
        }
        /// <summary>
        /// the CastsShadows property
        /// </summary>
        public bool CastsShadows
        {
            get 
            {
                return this.castsShadows;
            }
            set
            {
                this.castsShadows = value;
            }
        }
        /// <summary>
        /// the PreviewIndex property
        /// </summary>
        public int PreviewIndex
        {
            get 
            {
                return this.previewIndex;
            }
            set
            {
                this.previewIndex = value;
            }
        }
        /// <summary>
        /// Decides whether preview3D_ObjectMoved builds a helper shape and whether
        /// UpdatePreviewObject shows an existing one.
        /// </summary>
        public bool ShowLightPreview
        {
            get { return showLightPreview; }
            set { showLightPreview = value; }
        }

        public ISceneNode PreviewNode
        {
            get { return previewNode; }
            set { previewNode = value; }
        }

        /// <summary>
        /// If set before Preview3D is assigned, the Preview3D setter uses this node as previewNode
        /// and adds it to the scene.
        /// </summary>
        public ISceneNode ExternalPreviewNode
        {
            get { return externalPreviewNode; }
            set { externalPreviewNode = value; }
        }

        public double Radius
        {
            get { return radius; }
            set { radius = value; }
        }

		/// <summary>
		/// Gets or sets the number of samples to use when casting smooth shadows, when this light is
		/// considered a smooth shadow caster.
		/// </summary>
		public int ShadowSamples
		{
			get { return shadowSamples; }
			set { shadowSamples = value; }
		}

		/// <summary>
		/// Gets or sets whether or not this light is considered a smooth shadow caster.
		/// </summary>
		public bool CastsSmoothShadows
		{
			get { return castsSmoothShadows; }
			set { castsSmoothShadows = value; }
		}
        #endregion
        #region ------------------------- methods

        /// <summary>
        /// copies the values of this instance to another CyDialogData object;
        /// must be implemented in this Base Class
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // this is default code, you don't need to change anything in every derived class
            if(destination == null)
                throw new BaseArgumentNullException("destination");
            // Copying onto itself does nothing.
            if(destination == this)
                return;
            // A destination of any other type is left unchanged without an error.
            LightSourceProperties p = destination as LightSourceProperties;
            if(p == null)
                return;

            p.name = this.name;
            p.factory = this.factory;
            p.enabled = this.enabled;
            p.lightColor = this.lightColor;
            p.intensity = this.intensity;
            p.hasAmbient = this.hasAmbient;
            p.ambientIntensity = this.ambientIntensity;
            p.hasPosition = this.hasPosition;
            // Vectors are copied by component, so the destination keeps its own vector instances.
            p.position.CopyValuesFrom(this.position);
            p.hasDirection = this.hasDirection;
            p.direction.CopyValuesFrom(this.direction);
            p.hasCone = this.hasCone;
            p.cutoffAngle = this.cutoffAngle;
            p.cutoffExponent = this.cutoffExponent;
            p.hasDistanceAttenuation = this.hasDistanceAttenuation;
            p.constantAttenuation = this.constantAttenuation;
            p.linearAttenuation = this.linearAttenuation;
            p.quadraticAttenuation = this.quadraticAttenuation;
            p.power = this.power;
            p.castsShadows = this.castsShadows;
            p.previewIndex = this.previewIndex;
            // The external node is shared by reference, while preview3D, previewNode, lightNode
            // and the helper shape stay with this instance.
            p.externalPreviewNode = this.externalPreviewNode;
            p.radius = this.radius;
			p.shadowSamples = this.shadowSamples;
			p.castsSmoothShadows = this.castsSmoothShadows;
        }

        public void CopyValuesTo(ILightNode destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination");
            // The stored factory name must equal the node's factory name, so values from one kind
            // of light cannot be written into another.
            if (Factory != destination.Factory.Name)
                throw new BaseInvalidOperationException("Light Factory Type mismatch !");
            destination.Name = Name;
            destination.Enabled = Enabled;
            // The System.Drawing color is wrapped in the node's Color4 type.
            destination.LightColor = new Color4(LightColor);
            destination.Intensity = Intensity;

            // The optional groups are written only when the destination node reports support for
            // them; this object's Has flags are not checked here, so a node with HasCone false
            // keeps its own cutoff values.
            if (destination.HasAmbient) destination.AmbientIntensity = AmbientIntensity;
            if (destination.HasPosition) destination.Position = Position;
            if (destination.HasDirection) destination.Direction = Direction;
            
            if (destination.HasCone)
            {
                destination.CutoffAngle = CutoffAngle;
                destination.CutoffExponent = CutoffExponent;
            }
            if (destination.HasDistanceAttenuation)
            {
                destination.ConstantAttenuation = ConstantAttenuation;
                destination.LinearAttenuation = LinearAttenuation;
                destination.QuadraticAttenuation = QuadraticAttenuation;
            }

            destination.Power = Power;
            destination.CastsShadows = CastsShadows;
            destination.Radius = Radius;
			destination.ShadowSamples = ShadowSamples;
			destination.CastsSmoothShadows = CastsSmoothShadows;
        }
        /// <summary>
        /// The reverse of CopyValuesTo(ILightNode), except that here the Has flags are taken from
        /// the source as well.
        /// </summary>
        public void CopyValuesFrom(ILightNode source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source");
            Name = source.Name;
            // Keeps the factory name so that a later CopyValuesTo on the same kind of node passes
            // the factory check.
            Factory = source.Factory.Name;
            Enabled = source.Enabled;
            // The node color is read into a Color through an out parameter and then passed through
            // the LightColor setter, which forces alpha to 255.
            Color lightColor = Color.Empty;
            source.LightColor.CopyValuesTo(out lightColor);
            LightColor = lightColor;
            Intensity = source.Intensity;

            // Each condition assigns the source's flag to this object and tests the value it
            // assigned; when a flag is false the matching values keep whatever this object held
            // before.
            if (HasAmbient = source.HasAmbient) AmbientIntensity = source.AmbientIntensity;
            // The Position setter copies components, so this object does not share the node's
            // vector.
            if (HasPosition = source.HasPosition) Position = source.Position;
            if (HasDirection = source.HasDirection) Direction = source.Direction;
            if (HasCone = source.HasCone)
            {
                CutoffAngle = source.CutoffAngle;
                CutoffExponent = source.CutoffExponent;
            }
            if (HasDistanceAttenuation = source.HasDistanceAttenuation)
            {
                ConstantAttenuation = source.ConstantAttenuation;
                LinearAttenuation = source.LinearAttenuation;
                QuadraticAttenuation = source.QuadraticAttenuation;
            }

            Power = source.Power;
            CastsShadows = source.CastsShadows;
            Radius = source.Radius;
			ShadowSamples = source.ShadowSamples;
			CastsSmoothShadows = source.CastsSmoothShadows;
        }

        #endregion
        #region ------------------------- ICyDialogPageProvider implementation

        /// <summary>
        /// this method is called by the Dialog, when the dialog pages are initialized
        /// the return value false lets the dialog abort;
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // A null args returns false, which the summary says makes the dialog abort.
            if (args == null) return false;
            CyUserDialogPage lightpage;
            // The page follows the flags: position and direction gives the spot page, direction
            // only gives the directional page, position only gives the positional page, and
            // neither gives the ambient page.
            if (hasPosition && hasDirection)
            {
                lightpage = new SpotLightSourcePropertyPage();
                // The spot and positional pages, whose lights can be dragged in the preview,
                // subscribe to UpdateDialog; the drag handler calls FireUpdateDialog after moving
                // the light.
                UpdateDialog += new CyUpdateDialogEventHandler((lightpage as SpotLightSourcePropertyPage).OnDialogPageChangedExternal);
            }
            else if (hasDirection)
            {
                lightpage = new DirectionalLightSourcePropertyPage();
            }
            else if (hasPosition)
            {
                lightpage = new PositionalLightSourcePropertyPage();
                UpdateDialog += new CyUpdateDialogEventHandler((lightpage as PositionalLightSourcePropertyPage).OnDialogPageChangedExternal);
            }
            else
            {
                lightpage = new AmbientLightSourcePropertyPage();
            }
            // The page edits this object as its data.
            lightpage.SetDataReference(this);
            lightpage.Text = Name;
            lightpage.ListImage = ResourceHelper.LoadBitmap("LightingPage.ico");
            lightpage.TreeImage = null;
            // The page is added under the parent page node when one is given, otherwise at the top
            // level of the page container.
            if (args.ParentPageNode != null)
            {
                CyPageNode pn = args.ParentPageNode.PageNodes.Add(lightpage);
            }
            else
            {
                CyPageNode pn = args.PageContainer.PageNodes.Add(lightpage);
            }
            return true;
        }
        #endregion
        #region ------------------------- ICyDialogPreviewProvider implementation

        /// <summary>
        /// sets the preview object
        /// </summary>
        public BrivelinPreview Preview3D
        {
            get { return preview3D; }
            // The three drag handlers are attached on every non-null assignment; an external node,
            // if present, becomes the previewed node and the preview's own lights are turned off
            // so the scene's lights show.
            set
            {
                preview3D = value;
                if (preview3D != null)
                {
                    preview3D.ObjectBeginMove += new PickedEventFunc(preview3D_ObjectBeginMove);
                    preview3D.ObjectEndMove += new PickedEventFunc(preview3D_ObjectEndMove);
                    preview3D.ObjectMoved += new PickedEventFunc(preview3D_ObjectMoved);
                    if (externalPreviewNode != null)
                    {
                        PreviewNode = externalPreviewNode;
                        preview3D.Scene.AddObject(externalPreviewNode);
                        preview3D.ShowAll();
                        preview3D.InternalLightsOn = false;
                    }
                }
            }
        }
        /// <summary>
        /// gets the Preview3D object
        /// </summary>
        public object PreviewObject
        {
            get 
            {
                // Returns the previewed scene node, not the preview control.
                return this.previewNode;
            }
        }

        /// <summary>
        /// This method can be called (by the ICyDialogPreviewProvider), before using the preview property
        /// or it creates the PreviewObject property etc.
        /// This method is not required to be implemented
        /// </summary>
        public void CreatePreviewObject()
        {
            // Runs only when nothing is previewed yet and a preview exists, so nothing is created
            // when Preview3D has already taken an external node.
            if(previewNode == null && preview3D != null)
            {
                // create a new scene node with our visual object
                if (previewIndex < 0)
                {
                    preview3D.AddSolid("$cone");
                    // Builds a solid from the factory name, treats it as the light node, and
                    // applies this object's values to it.
                    previewNode = preview3D.AddSolid(factory) as ILightNode;
                    this.CopyValuesTo((ILightNode)previewNode);
                    // show the objects bounding box
                    preview3D.ShowAll();
                    preview3D.InternalLightsOn = false;
                    preview3D.ObjectsLightsOn = true;
                }
            }
        }

        /// <summary>
        /// Rebuilds the helper shape: it always removes and disposes the old shape first, then
        /// builds a new one only when a light node has been found, is enabled and ShowLightPreview
        /// is on. The drag handler is the overload that takes sender and e.
        /// </summary>
        void preview3D_ObjectMoved()
        {
            // update the light preview node
            if (lightpreviewNode != null)
            {
                preview3D.Scene.RemoveObject(lightpreviewNode);
                SceneManager.DisposeSceneNode(lightpreviewNode);
                lightpreviewNode = null;
            }
            if (lightNode == null) return;
            if (!lightNode.Enabled) return;
            if (!showLightPreview) return;
            // A single emissive, half-transparent material in the light color, with no diffuse or
            // specular response.
            MaterialList lightColorList = new MaterialList();
            int idx = lightColorList.Add(SceneManager.CreateBaseMaterial());
            lightColorList[0].EmissiveColor = lightNode.LightColor;
            lightColorList[0].DiffuseIntensity = 0;
            lightColorList[0].SpecularIntensity = 0;
            lightColorList[0].EmissiveIntensity = 1;
            lightColorList[0].Transparency = 0.5;

            if (hasPosition && hasDirection)
            {
                // l is the largest component of the preview node's world extents and scales the
                // shape; with l = 10 and radius below 0.01 the sphere radius is 0.25, and the
                // frustum is moved 11 units along negative z.
                double l = previewNode.GetWorldExtends().MaxVal();
                Solid sphereSolid = new Solid();
                if (radius < 0.01)
                {
                    sphereSolid.Sphere(l * 0.025);
                }
                else
                {
                    sphereSolid.Sphere(radius);
                }
                Solid solid = new Solid();
                solid.Frustrum(Util.Tan(CutoffAngle / 2.0) * l * 1.1, 0, l * 1.1);
                solid.Translate(0, 0, -l * 1.1);
                sphereSolid = Solid.Union(sphereSolid, solid);
                // Rotates the shape from the negative z axis onto direction: the axis is direction
                // × default and the angle is -acos(default · direction). For direction (0, 0, -1)
                // the dot product is 1 and the angle is 0. The acos result is a true angle only
                // when direction has unit length.
                Vector3 defaultDirection = new Vector3(0, 0, -1);
                Vector3 directionAxis = Vector3.CrossProduct(direction, defaultDirection);
                double angleToTurn = -(Util.ACos(Vector3.DotProduct(defaultDirection, direction)));
                Matrix4 directionMatrix = new Matrix4();
                directionMatrix.InitAxisRotated(directionAxis, angleToTurn);
                sphereSolid.Transform(directionMatrix);
                lightpreviewNode = sphereSolid.VisualizationObject(lightColorList);
                // Places the shape at the light position transformed by the light node's world
                // matrix, so it sits where the light is in world space.
                lightpreviewNode.HardTranslate(position.Transformed((lightNode as MeltaBex.Public.ISceneNode).WorldTransform.Matrix));
                // Movable so the user can drag it; the drag handlers turn the drag into a new
                // light position.
                lightpreviewNode.Moveable = true;
            }
            else if (hasDirection)
            {
                // The directional shape is a cylinder with a tip at its +z end, rotated from +z
                // onto direction. It is centered rather than placed at a position, because only a
                // direction is defined.
                double l = previewNode.GetWorldExtends().MaxVal();
                Solid cylinderSolid = new Solid();
                cylinderSolid.Cylinder(l * 0.025, l * 1.1);
                Solid solid = new Solid();
                solid.Frustrum(l * 0.05, 0, l * 0.1);
                solid.Translate(0, 0, l * 1.1);
                cylinderSolid = Solid.Union(cylinderSolid, solid);
                Vector3 defaultDirection = new Vector3(0, 0, 1);
                Vector3 directionAxis = Vector3.CrossProduct(direction, defaultDirection);
                double angleToTurn = -(Util.ACos(Vector3.DotProduct(defaultDirection, direction)));
                Matrix4 directionMatrix = new Matrix4();
                directionMatrix.InitAxisRotated(directionAxis, angleToTurn);
                cylinderSolid.Transform(directionMatrix);
                lightpreviewNode = cylinderSolid.VisualizationObject(lightColorList);
                lightpreviewNode.HardCenterObject();
            }
            else if (hasPosition) 
            {
                // A positional light gets a sphere only, sized as in the spot case and placed at
                // the light's world position.
                Solid sphereSolid = new Solid();
                if (radius < 0.01)
                {
                    sphereSolid.Sphere(previewNode.GetWorldExtends().MaxVal() * 0.025);
                }
                else
                {
                    sphereSolid.Sphere(radius);
                }
                lightpreviewNode = sphereSolid.VisualizationObject(lightColorList);
                lightpreviewNode.HardCenterObject();
                lightpreviewNode.HardTranslate(position.Transformed((lightNode as MeltaBex.Public.ISceneNode).WorldTransform.Matrix));
                lightpreviewNode.Moveable = true;
            }
            else
            {
                // With neither flag set, a box of 1.1 times the preview node's extents is placed
                // at the node's world position, so it encloses the whole object.
                Solid boxSolid = new Solid();
                boxSolid.Box(previewNode.GetWorldExtends() * 1.1);
                lightpreviewNode = boxSolid.VisualizationObject(lightColorList);
                lightpreviewNode.HardCenterObject();
                lightpreviewNode.HardTranslate(previewNode.GetWorldPosition());
            }
            if (lightpreviewNode != null)
            {
                preview3D.Scene.AddObject(lightpreviewNode);
            }
            else
            {
                // The material is disposed only when no shape was built to hold it.
                SceneManager.DisposeMaterial(lightColorList[0]);
            }
        }

        /// <summary>
        /// called to update the preview after any user entry;
        /// eventArgs gives you additional information about
        /// the page or field that was changed
        /// </summary>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            // Pushes the dialog values into the previewed light after each edit.
            if (preview3D == null) return;
            if (previewNode != null)
            {
                // When the preview built its own light, previewNode is that light, so the values
                // go straight into it.
                if (previewIndex < 0)
                {
                    CopyValuesTo((ILightNode)previewNode);
                    preview3D.Refresh();
                    return;
                }
                // Otherwise the light at previewIndex is looked up once inside previewNode and
                // cached, and its helper shape is built.
                if (lightNode == null)
                {
                    ISceneNodeList list = new SceneNodeList();
                    previewNode.ExtractLights(list);
                    lightNode = (ILightNode)list[previewIndex];
                    preview3D_ObjectMoved();
                }
                // A page reset rebuilds the helper shape, because the flags, position or direction
                // may have changed; other edits only update the color and visibility of the
                // existing shape.
                if (eventArgs != null && eventArgs.Reason == DialogChangeReason.PageReset)
                {
                    CopyValuesTo(lightNode);
                    preview3D_ObjectMoved();
                    preview3D.Refresh();
                }
                else if (lightNode != null)
                {
                    CopyValuesTo(lightNode);
                    if (lightpreviewNode != null)
                    {
                        lightpreviewNode.Material.EmissiveColor = lightNode.LightColor;
                        lightpreviewNode.Visible = lightNode.Enabled && showLightPreview;
                    }
                    preview3D.Refresh();
                }
            }
        }
        #endregion
        #region ------------------------- serialization interface

        /// <summary>
        /// The keys written here are the ones the SerializationInfo constructor reads; the last
        /// three use lower-case keys that the constructor reads with defaults.
        /// </summary>
        public override void GetObjectData( SerializationInfo info, StreamingContext context )
        {
            base.GetObjectData( info, context );
            info.AddValue( "Name", this.name );
            info.AddValue( "Factory", this.factory );
            info.AddValue( "Enabled", this.enabled );
            info.AddValue( "LightColor", this.lightColor );
            info.AddValue( "Intensity", this.intensity );
            info.AddValue( "HasAmbient", this.hasAmbient );
            info.AddValue( "AmbientIntensity", this.ambientIntensity );
            info.AddValue( "HasPosition", this.hasPosition );
            info.AddValue( "Position_x", this.position.x );
            info.AddValue( "Position_y", this.position.y );
            info.AddValue( "Position_z", this.position.z );
            info.AddValue( "HasDirection", this.hasDirection );
            info.AddValue( "Direction_x", this.direction.x );
            info.AddValue( "Direction_y", this.direction.y );
            info.AddValue( "Direction_z", this.direction.z );
            info.AddValue( "HasCone", this.hasCone );
            info.AddValue( "CutoffAngle", this.cutoffAngle );
            info.AddValue( "CutoffExponent", this.cutoffExponent );
            info.AddValue( "HasDistanceAttenuation", this.hasDistanceAttenuation );
            info.AddValue( "ConstantAttenuation", this.constantAttenuation );
            info.AddValue( "LinearAttenuation", this.linearAttenuation );
            info.AddValue( "QuadraticAttenuation", this.quadraticAttenuation );
            info.AddValue( "Power", this.power );
            info.AddValue( "CastsShadows", this.castsShadows );
            info.AddValue( "PreviewIndex", this.previewIndex );
            info.AddValue( "light_source_radius", this.radius );
            info.AddValue( "shadow_samples", this.shadowSamples );
            info.AddValue( "casts_smooth_shadows", this.castsSmoothShadows );
        }

        /// <summary>
        /// After loading, if the parent is a BMeshObject with a visualization, the restored values
        /// are pushed into its light at previewIndex.
        /// </summary>
        public override void OnDeserialization(Object sender)
        {
            base.OnDeserialization(sender);
            BMeshObject o = this.Parent as BMeshObject;
            if (o != null)
            {
                if (previewIndex >= 0)
                {
                    MeltaBex.Public.ISceneNode sn = o.GetVisualizationObject();
                    if (sn != null)
                    {
                        ISceneNodeList list = new SceneNodeList();
                        sn.ExtractLights(list);
                        // An index beyond the extracted lights is skipped without an error.
                        if (previewIndex < list.Count)
                            this.CopyValuesTo((MeltaBex.Public.ILightNode)list[previewIndex]);
                    }
                }
            }
        }
        #endregion

        #region ------------------------- helper functions

        /// <summary>
        /// The copy constructor copies the base part and all the light values.
        /// </summary>
        public override object Clone()
        {
            return new LightSourceProperties(this);
        }

        /// <summary>
        /// moves the light position along with the dragged light preview node
        /// </summary>
        private void preview3D_ObjectMoved(object sender, IObjectPickedEventArgs e)
        {
            // Only drags of the helper shape of a light with a position count. Example: light at
            // (1,0,0) picked at (1,0.5,0) gives transVec (0,-0.5,0), and a later pick at (2,0.5,0)
            // sets the light to (2,0,0).
            if (e.SubNode == lightpreviewNode)
            {
                if (hasPosition)
                {
                    position = e.Position + transVec;
                    lightNode.Position = position;
                    // The new position is written to the cached light node, and FireUpdateDialog
                    // is called so the dialog can show it.
                    FireUpdateDialog(null);
                }
            }
        }
        /// <summary>
        /// Records the offset used by each following move of this drag.
        /// </summary>
        private void preview3D_ObjectBeginMove(object sender, IObjectPickedEventArgs e)
        {
            transVec = position - e.Position;
        }
        /// <summary>
        /// Ends a drag without further work, since each move has already updated the position.
        /// </summary>
        private void preview3D_ObjectEndMove(object sender, IObjectPickedEventArgs e)
        {
        }

        #endregion


    }
}
