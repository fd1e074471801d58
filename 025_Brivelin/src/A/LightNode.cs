using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base class for light specific scene nodes.
	/// </summary>
	internal class LightNode : SceneNode, ILightNode
    {
		/// <summary>
		/// Stored flag only; the Enabled getter also folds in visibility.
		/// </summary>
		private bool enabled;

		private double ambientIntensity;
		
		/// <summary>
		/// Kept as the one instance for the node's lifetime; the setter copies values into it
		/// rather than replacing it.
		/// </summary>
		private Color4 lightColor = new Color4();
		private double intensity = 1.0;

		private double linearAttenuation;
		private double quadraticAttenuation;

		private Vector3 position = new Vector3();
		private double radius;

		private Vector3 direction = new Vector3();
		/// <summary>
		/// The default cone is 45 degrees, stored in radians like every cutoff angle.
		/// </summary>
		private double cutoffAngle = Util.DegreesToRadians(45);
		private double cutoffExponent = 1.0;
		private double constantAttenuation = 1.0;
		private double power = 100.0;
		private bool castsShadows = true;
		/// <summary>
		/// Used only when smooth shadows are on, per the ShadowSamples remarks.
		/// </summary>
		private int shadowSamples = 25;
		private bool castsSmoothShadows = true;
		
		/// <summary>
		/// Internal constructor.
		/// </summary>
		/// <param name="myF">Scene-node factory.</param>
		public LightNode(ISceneNodeFactory myF)
			: base(myF)
		{
			// Defaults to white with a zero fourth component.
			lightColor.Set(1, 1, 1, 0);
			position.SetValues(0, 1, 0);
			// The default direction points straight down the negative Y axis, below the default
			// position at (0, 1, 0).
			direction.SetValues(0,-1, 0);
		}

		/// <summary>
		/// Copies the property values from the given node instance.
		/// </summary>
		/// <param name="sourceNode">Source-node instance.</param>
		/// <param name="cloneMaterials">Clone contained materials too.</param>
		/// <param name="cloneTextures">Clone contained textures too.</param>
		public override void CopyFrom(ISceneNode sourceNode, 
			bool cloneMaterials, bool cloneTextures)
		{
			// if source node don't match the type  
			if (!(sourceNode is ILightNode))
			{
				// Any light node is accepted here; the subclasses narrow this to their own type
				// before calling down.
				throw new 
					BaseInvalidOperationException("sourceNode");
			}

			// call base method
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);

			// Reads the stored flag of a LightNode source, so a hidden but enabled source stays
			// enabled.
			enabled = (sourceNode is LightNode) ? ((LightNode)sourceNode).enabled : ((ILightNode)sourceNode).Enabled;
			intensity = ((ILightNode)sourceNode).Intensity;
			ambientIntensity = ((ILightNode)sourceNode).AmbientIntensity;
			// Cloned so the two nodes do not share vector instances.
			position = (Vector3)((ILightNode)sourceNode).Position.Clone();
			direction = (Vector3)((ILightNode)sourceNode).Direction.Clone();
			cutoffAngle = ((ILightNode)sourceNode).CutoffAngle;
			cutoffExponent = ((ILightNode)sourceNode).CutoffExponent;
			constantAttenuation = ((ILightNode)sourceNode).ConstantAttenuation;
			linearAttenuation = ((ILightNode)sourceNode).LinearAttenuation;
			quadraticAttenuation = ((ILightNode)sourceNode).QuadraticAttenuation;
			power = ((ILightNode)sourceNode).Power;
			castsShadows = ((ILightNode)sourceNode).CastsShadows;

			((ILightNode)sourceNode).LightColor.CopyValuesTo(lightColor);

			radius = ((ILightNode)sourceNode).Radius;
			// Shadow samples and radius are copied raw, with no range checks.
			shadowSamples = ((ILightNode)sourceNode).ShadowSamples;
			castsSmoothShadows = ((ILightNode)sourceNode).CastsSmoothShadows;

		}

		/// <summary>
		/// Gets a value indicating whether the <see cref="ILightNode"/> 
		/// does produce light on the scene or not.
		/// </summary>
		/// <value>
		/// <c>true</c> if the light is ON , otherwise 
		/// <c>false.</c>
		/// </value>
		/// <remarks>
		/// This property combines the property 
		/// <see cref="ILightNode.Enabled"/>
		/// with the property <see cref="SceneNode.Visible"/>.
		/// If one of those properties evaluates to <c>false</c> the 
		/// light is OFF.
		/// </remarks>
		public virtual bool Enabled
		{
			get
			{
				// The light counts as on only when it is both enabled and visible.
				if (!enabled || !Visible)
				{
					return false;
				}
				else
				{
					return true;
				}
			}
			set
			{
				enabled = value;
			}
		}

		/// <summary>
		/// Gets the light color.
		/// </summary>
		/// <remarks>
		/// Per default this is set to 
		/// <c>(1.0, 1.0, 1.0, 0.0)</c>, the white light.
		/// Be sure that the color values are normalized
		/// within range 0.0 to 1.0. Normalize your color 
		/// by using <see cref="Brivelin.MeltaBex.Color4.Clip()"/>
		/// method.
		/// </remarks>
		/// <value>Color of the light.</value>
		public virtual Color4 LightColor
		{
			get
			{
				return lightColor;
			}
			set
			{
				// Values are copied into the held colour and clipped, so the caller's instance is
				// never kept or changed.
				lightColor.CopyValuesFrom(value);
				lightColor.Clip();
			}
		}

		
		/// <summary>
		/// Gets or sets the intensity of the light source.
		/// </summary>
		/// <remarks>Per default the light intensity is set to 
		/// <c>1.0</c>.
		/// Values may be clipped down within range 0.0 to 1.0 while call
		/// to <see cref="Intensity"/>. 
		/// </remarks>
		/// <value>
		/// The intensity of the light.
		/// </value>
		public virtual double Intensity
		{
			get
			{
				return intensity;
			}
			set
			{
				// Out-of-range values are clamped, not rejected: -0.5 becomes 0.0 and 1.5 becomes
				// 1.0.
				if (value < 0.0)
				{
					intensity = 0.0;
				}
				else
				{
					if (value > 1.0)
					{
						intensity = 1.0;
					}
					else
					{
						intensity = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance has 
		/// a ambient light color.
		/// </summary>
		/// <remarks>
		/// Returns a value indicating depending on the
		/// node type.
		/// </remarks>
		/// <value>
		/// <c>true</c> if a ambient light color, otherwise 
		/// <c>false.</c>
		/// </value>
		public virtual bool HasAmbient
		{
			get
			{
				// Subclasses override this to advertise which properties matter for their kind.
				return false;
			}
		}

		/// <summary>
		/// Gets or sets the intensity of the ambient light.
		/// </summary>
		/// <value>The intensity.</value>
		public virtual double AmbientIntensity
		{
			get
			{
				return ambientIntensity;
			}
			set
			{
				// Clamped to 0..1 the same way as Intensity.
				if (value < 0.0)
				{
					ambientIntensity = 0.0;
				}
				else
				{
					if (value > 1.0)
					{
						ambientIntensity = 1.0;
					}
					else
					{
						ambientIntensity = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance has a position.
		/// </summary>
		/// <remarks>
		/// <value>
		/// <c>true</c> if position; otherwise, <c>false</c>.
		/// </value>
		/// </remarks>
		public virtual bool HasPosition
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Gets or sets the position if the light source within the 3D-scene.
		/// </summary>
		/// <value>The position.</value>
		/// <remarks>
		/// <para>World position of the light</para>
		/// </remarks>
		public virtual Vector3 Position
		{
			get
			{
				return position;
			}
			set
			{
				// Copies into the held vector, so later changes to the caller's vector do not move
				// the light.
				position.CopyValuesFrom(value);
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance has a direction.
		/// </summary>
		/// <remarks>
		/// <value>
		/// <c>true</c> if direction; otherwise, <c>false</c>.
		/// </value>
		/// </remarks>
		public virtual bool HasDirection
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Gets or sets the direction of the light.
		/// </summary>
		/// <value>The direction.</value>
		/// <remarks>
		/// <para>
		/// Direction of a spotlight or directional light. Irrelevant for 
		/// omnilights.
		/// </para>
		/// <para>
		/// To set the spotDirection value, it must not be the zero vector 
		/// <see cref="Vector3.Zero"/>.
		/// If this occour a <see cref="BaseArgumentOutOfRangeException"/> is 
		/// thrown.
		/// After that the normalzied direction is stored. Only normalized
		/// vector's can be get from this property.
		/// </para>
		/// </remarks>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Direction must not be zero length.
		/// </exception>
		public virtual Vector3 Direction
		{
			get
			{
				return direction;
			}
			set
			{
				// Near-zero vectors are rejected because they cannot be normalized; 1e-8 is the
				// cutoff length.
				if (value.Length < 1e-8)
				{
					BaseArgumentOutOfRangeException tmp = 
						new BaseArgumentOutOfRangeException("Direction");
					throw tmp;
				}
				direction.CopyValuesFrom(value);
				// Stored normalized, so setting (0, 0, 5) yields (0, 0, 1).
				double vL = direction.Normalize();
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance has a cone.
		/// </summary>
		/// <remarks>
		/// <value>
		/// <c>true</c> if cone; otherwise, <c>false</c>.
		/// </value>
		/// </remarks>
		public virtual bool HasCone
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets the angle of the cutoff.
		/// </summary>
		/// <value>The angle of the cutoff.</value>
		/// <remarks>
		/// The angle of a cone emanating from a spotlight. 
		/// The angle is specified in radians/180 degrees. The
		/// value of this attribute is clipped so that it always falls
		/// in the range 0 .. Util.DegreesToRadians(180). 
		/// </remarks>
		public virtual double CutoffAngle
		{
			get
			{
				return cutoffAngle;
			}
			set
			{
				// Clamped to 0..pi radians; a value of 4.0 is stored as pi.
				if (value < 0)
				{
					cutoffAngle = 0;
				}
				else
				{
					if (value > Util.DegreesToRadians(180.0))
					{
						cutoffAngle = Util.DegreesToRadians(180.0);
					}
					else
					{
						cutoffAngle = value;
					}
				}
	
			}
		}

		/// <summary>
		/// Gets or sets the exponent of the cutoff.
		/// </summary>
		/// <value>The exponent of the cutoff.</value>
		/// <remarks>
		/// <para>
		/// Exponent of a spotlight's distribution.
		/// These values are clipped so that they always fall in the range 0 ..
		/// 1. Lights will be initialized with a default value of 1 here.
		/// </para>
		/// </remarks>
		public virtual double CutoffExponent
		{
			get
			{
				return cutoffExponent;
			}
			set
			{
				// Clamped to 0..1 like the attenuation factors.
				if (value < 0.0)
				{
					cutoffExponent = 0.0;
				}
				else
				{
					if (value > 1.0)
					{
						cutoffExponent = 1.0;
					}
					else
					{
						cutoffExponent = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance 
		/// has a distance attenuation.
		/// </summary>
		/// <remarks>
		/// <para>
		/// <value>
		/// <c>true</c> if distance attenuation; 
		/// otherwise, <c>false</c>.
		/// </value>
		/// </para>
		/// <para>
		/// Not supported by all kinds of light node in all 
		/// 3D-Engines. 
		/// </para>
		/// </remarks>
		public virtual bool HasDistanceAttenuation
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets the light constant attenuation.
		/// </summary>
		/// <value>The light constant attenuation.</value>
		/// <remarks>
		/// These values are clipped so that they always fall in the range 0 ..
		/// 1. Lights will be initialized with a default value of 1 here.
		/// </remarks>
		public virtual double ConstantAttenuation
		{
			get
			{
				return constantAttenuation;
			}
			set
			{
				// Clamped to 0..1; the default is 1 and the linear and quadratic terms default to
				// 0.
				if (value < 0.0)
				{
					constantAttenuation = 0.0;
				}
				else
				{
					if (value > 1.0)
					{
						constantAttenuation = 1.0;
					}
					else
					{
						constantAttenuation = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets or sets the light linear attenuation.
		/// </summary>
		/// <value>The light linear attenuation.</value>
		/// <remarks>
		/// These values are clipped so that they always fall in the range 0 ..
		/// 1. Lights will be initialized with a default value of 0 here.
		/// </remarks>
		public virtual double LinearAttenuation
		{
			get
			{
				return linearAttenuation;
			}
			set
			{
				if (value < 0.0)
				{
					linearAttenuation = 0.0;
				}
				else
				{
					if (value > 1.0)
					{
						linearAttenuation = 1.0;
					}
					else
					{
						linearAttenuation = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets or sets the light quadratic attenuation.
		/// </summary>
		/// <value>The light quadratic  attenuation.</value>
		/// <remarks>
		/// These values are clipped so that they always fall in the range 0 ..
		/// 1. Lights will be initialized with a default value of 0 here.
		/// </remarks>
		public virtual double QuadraticAttenuation
		{
			get
			{
				return quadraticAttenuation;
			}
			set
			{
				if (value < 0.0)
				{
					quadraticAttenuation = 0.0;
				}
				else
				{
					if (value > 1.0)
					{
						quadraticAttenuation = 1.0;
					}
					else
					{
						quadraticAttenuation = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets or sets the light power.
		/// </summary>
		/// <value>The light power.</value>
		/// <remarks>
		/// Lights will be initialized with a default value of 100 here.
		/// </remarks>
		public virtual double Power
		{
			get
			{
				return power;
			}
			set
			{
				// Stored unclamped, unlike the attenuation and intensity values.
				power = value;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance 
		/// casts shadows.
		/// </summary>
		/// <value><c>true</c> if casts shadows; 
		/// otherwise, <c>false</c>.</value>
		/// <remarks>
		/// <para>
		/// Note that shadows may be globally turned off per instance of
		/// <see cref="Camera"/> or per instance of <see cref="SceneManager"/>
		/// independently of the value set in this property.
		/// </para>
		/// </remarks>
		public virtual bool CastsShadows
		{
			get
			{
				return castsShadows;
			}
			set
			{
				castsShadows = value;
			}
		}

		/// <summary>
		/// Gets or sets the light radius.
		/// </summary>
		/// <value>The radius of this light.</value>
		/// <remarks>
		/// <para>
		/// Radius of the surface of the light source. Not to be confused with
		/// <see cref="Power"/> or intensity.
		/// </para>
		/// <para>
		/// Not supported by all kinds of light node in all 
		/// 3D-Engines. Use <see cref="HasPosition"/>
		/// to check whether a light has a position.
		/// </para>
		/// </remarks>
		public virtual double Radius
		{
			get
			{
				return radius;
			}
			set
			{
				radius = value;
			}
		}

		/// <summary>
		/// Gets or sets the number of shadow samples the light will take per
		/// fragment when 
		/// the <see cref="SceneNode"/> is rendered for a camera.
		/// </summary>
		/// <value>The shadow samples.</value>
		/// <remarks>
		/// This is only relevant 
		/// for smooth shadows (<see cref="CastsSmoothShadows"/>).
		/// </remarks>
		public virtual int ShadowSamples
		{
			get
			{
				return shadowSamples;
			}
			set
			{
				// Stored as given with no lower bound.
				shadowSamples = value;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether 
		/// this instance casts smooth shadows.
		/// </summary>
		/// <value>
		/// <c>true</c> if casts smooth shadows; 
		/// otherwise, <c>false</c>.
		/// </value>
		public virtual bool CastsSmoothShadows
		{
			get
			{
				return castsSmoothShadows;
			}
			set
			{
				castsSmoothShadows = value;
			}
		}
	}
}
