using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base class of scene-nodes containing or repesenting a camera.
	/// </summary>
	internal class CameraNode :
		SceneNode, ICameraNode
    {
		/// <summary>
		/// The default is about 45 degrees expressed in radians.
		/// </summary>
		private double fieldOfView = 0.785;

		private Vector3 position = new Vector3();
		private Vector3 target = new Vector3();
		private Vector3 up = new Vector3();

		private bool ortho = false;

		
		/// <summary>
		/// Internal constructor.
		/// </summary>
		/// <param name="myF">Scene-node factory instance.</param>
		public CameraNode(ISceneNodeFactory myF)
			: base(myF)
		{
			// The default camera sits 6 units up Y, looks at the origin and has Z as up.
			position.SetValues(0.0, 6.0, 0);
			target.SetValues(0,0, 0);
			up.SetValues(0,0, 1);
		}

		/// <summary>
		/// Gets or sets the field of view in radians.
		/// </summary>
		/// <value>The field of view in radians.</value>
		/// <remarks>
		/// <para>
		/// Valid values range from approximately Util.
		/// DegreesToRadians(2.6 degrees) (zoomed in) to 
		/// Util.DegreesToRadians(180 degrees) (zoomed
		/// out).
		/// </para>
		/// </remarks>
		public virtual double FieldOfView
		{
			get
			{
				return fieldOfView;
			}
			set
			{
				// Values outside about 0.045..3.125 radians are silently ignored, not clamped.
				if (value < 0.045) return;
				if (value > 3.125) return;
				
				fieldOfView = value;
			}
		}
			
		/// <summary>
		/// Gets or sets the camera's current position in 
		/// world space. 
		/// </summary>
		/// <value>The position of the camera.</value>
		public virtual Vector3 Position
		{
			get
			{
				return this.position;
			}
			set
			{
				// Rejects positions within 0.001 of the target so the view direction never
				// collapses to zero length.
				if (target.GetDistanceTo(value) < 0.001) return;
				
				position.CopyValuesFrom(value);
			}
		}

		/// <summary>
		/// Gets or sets the camera's X-Position in 
		/// world space. 
		/// </summary>
		/// <value>The X-Position of the camera.</value>
		public virtual double PositionX
		{
			get
			{
				return position.x;
			}
			set
			{
				Vector3 tmp = new Vector3(value, position.y, position.z);
				
				// Rejects points within 0.001 of the target so the view direction never
				// collapses to zero length.
				if (tmp.GetDistanceTo(target) < 0.001) return;
								
				position.x = value;
			}
		}

		/// <summary>
		/// Gets or sets the camera's Y-Position in 
		/// world space. 
		/// </summary>
		/// <value>The Y-Position of the camera.</value>
		public virtual double PositionY
		{
			get
			{
				return position.y;
			}
			set
			{
				Vector3 tmp = new Vector3(position.x, value, position.z);
				
				if (tmp.GetDistanceTo(target) < 0.001) return;
				position.y = value;
			}
		}

		/// <summary>
		/// Gets or sets the camera's Z-Position in 
		/// world space. 
		/// </summary>
		/// <value>The Z-Position of the camera.</value>
		public virtual double PositionZ
		{
			get
			{
				return position.z;
			}
			set
			{
				Vector3 tmp = new Vector3(position.x, position.y, value);
				
				if (tmp.GetDistanceTo(target) < 0.001) return;
				
				position.z = value;
			}
		}


		/// <summary>
		/// Gets or sets the camera's target in world space.
		/// </summary>
		/// <value>The target of the camera.</value>
		/// <remarks>
		/// <para>
		/// Note that this conceptually returns a position in world space. 
		/// I.e. conceptually represents the end point of the vector.
		/// </para>
		/// </remarks>
		public virtual Vector3 Target
		{
			get
			{
				return target;
			}
			set
			{
				// Targets within 0.001 of the position are ignored, which keeps Direction defined.
				if (position.GetDistanceTo(value) < 0.001) return;
				
				target.CopyValuesFrom(value);
			}
		}

		/// <summary>
		/// Gets or sets the camera's X-target in world space.
		/// </summary>
		/// <value>The X-target of the camera.</value>
		public virtual double TargetX
		{
			get
			{
				return target.x;
			}
			set
			{
				Vector3 tmp = new Vector3(value,
					target.y, target.z);
				
				// The candidate target is checked against the position before only X is changed.
				if (position.GetDistanceTo(tmp) < 0.001) return;
				
				target.x = value;
			}
		}

		/// <summary>
		/// Gets or sets the camera's Y-target in world space.
		/// </summary>
		/// <value>The Y-target of the camera.</value>
		public virtual double TargetY
		{
			get
			{
				return target.y;
			}
			set
			{
				Vector3 tmp = new Vector3(target.x,
					value, target.z);
				
				if (position.GetDistanceTo(tmp) < 0.001) return;
				
				target.y = value;
			}
		}

		/// <summary>
		/// Gets or sets the camera's Z-target in world space.
		/// </summary>
		/// <value>The Z-target of the camera.</value>
		public virtual double TargetZ
		{
			get
			{
				return target.z;
			}
			set
			{
				Vector3 tmp = new Vector3(target.x,
					target.y, value);
				
				if (position.GetDistanceTo(tmp) < 0.001) return;
				
				target.z = value;
			}
		}

		/// <summary>
		/// <para>Gets or sets the camera's direction in 
		/// world space. </para>
		/// </summary>
		/// <remarks>
		/// <para>
		/// You can set this instead of a 
		/// <see cref="ICameraNode.Target " />. 
		/// Do not try to set the position in the same 
		/// direction see method <see cref="SetPhiPsi"/> 
		/// to set the camera direction the the same 
		/// position diection by spehrical coordinates. 
		/// The direction is described by a normalized 
		/// vector.</para>
		/// </remarks>
		/// <value>The direction of the camera.</value>
		public virtual Vector3 Direction
		{
			get
			{
				// Computed from position and target each time rather than stored.
				Vector3 tmpDir = target - position;
				double dist = tmpDir.Normalize();
				
				return tmpDir;
			}
			set
			{
				Vector3 tmp = new Vector3(value);
				
				// Zero vectors are ignored because they give no direction.
				if (tmp.Normalize() < double.Epsilon) return;
				
				double dist = position.GetDistanceTo(target);
				// Keeps the current distance; with position (0, 6, 0), a distance of 6 and
				// direction (1, 0, 0), the target becomes (6, 6, 0).
				Vector3 newTarget = position + tmp * dist;
				
				// Replaces the target instance, unlike the Target setter, which copies into the
				// existing one.
				target = newTarget;
			}
		}

		/// <summary>
		/// Gets or sets the camera's curren known  vector to the camera's up 
		/// vector
		/// </summary>
		/// <value>The up vector of the camera.</value>
		/// <remarks> 
		/// <para>
		/// All values will be normalized, a zero vector is ignored.
		/// </para>
		/// </remarks>
		public virtual Vector3 Up
		{
			get
			{
				return up;
			}
			set
			{
				Vector3 tmp = new Vector3(value);
				
				// Zero vectors are ignored; any other vector is stored normalized.
				if (tmp.Normalize() < double.Epsilon) return;
				
				up.CopyValuesFrom(tmp);
			}
		}

		/// <summary>
		/// Gets or sets the camera's X-up vector.
		/// </summary>
		/// <value>The X-up direction of the camera.</value>
		public virtual double UpX
		{
			get
			{
				return up.x;
			}
			set
			{
				Vector3 tmp = new Vector3(value,
					up.y, up.z);
				
				// Only the X component of the normalized vector is kept, so the stored up vector
				// is not always unit length afterwards.
				if (tmp.Normalize() < double.Epsilon) return;

				up.x = tmp.x;
			}
		}

		/// <summary>
		/// Gets or sets the camera's Y-up vector.
		/// </summary>
		/// <value>The Y-up  direction of the camera.</value>
		public virtual double UpY
		{
			get
			{
				return up.y;
			}
			set
			{
				Vector3 tmp = new Vector3(up.x,
					value, up.z);
				
				if (tmp.Normalize() < double.Epsilon) return;
				
				up.y = tmp.y;
			}
		}

		/// <summary>
		/// Gets or sets the camera's Z-up vector.
		/// </summary>
		/// <value>The Z-up  direction of the camera.</value>
		public virtual double UpZ
		{
			get
			{
				return up.z;
			}
			set
			{
				Vector3 tmp = new Vector3(up.x,
					up.y, value);
				
				if (tmp.Normalize() < double.Epsilon) return;
				
				up.z = tmp.z;
			}
		}

		#region relative attribute write accessors
		/// <summary>
		/// Gets or sets a value indicating whether this instance is set 
		/// orthographical.
		/// </summary>
		/// <value><c>true</c> if ortho; otherwise, <c>false</c>.</value>
		public virtual bool Ortho
		{
			get
			{
				return ortho;
			}
			set
			{
				ortho = value;
			}
		}

		/// <summary>
		/// Gets or sets the phi angle.
		/// </summary>
		/// <remarks>
		/// If the value is smaller then 0, this value will converted into a 
		/// value between 0 and 360. If the value is bigger then 360, this 
		/// value will converted into a value between 0 and 360, too.
		/// </remarks>
		/// <value>The phi angle.</value>
		public virtual double Phi
		{
		
			get
			{
				double phi;
				Vector3 dir = Direction;
				// The cross product of the view direction and up gives the horizontal side vector
				// that phi is read from.
				Vector3 erg = Vector3.CrossProduct(dir, up);
				double abs = erg.Normalize();
				
				// The sign of Y picks the half-turn, so acos gives the full 0..2pi range.
				if (erg.y < 0)
				{
					phi = System.Math.Acos(erg.x);
				}
				else 
				{
					phi = Util.TWOPI - System.Math.Acos(erg.x);
				}
				
				while (phi < 0.0)
				{
					phi += Util.TWOPI;
				}
				
				while (phi > Util.TWOPI)
				{
					phi -= Util.TWOPI;
				}
				
				// Returned in degrees, while the internal math works in radians.
				return phi * Util.DegreesPerRadian;
			}
			set
			{
				SetPhiPsi(value, Psi);
			}
		}
				
		/// <summary>
		/// Gets or sets the Psi angle.
		/// </summary>
		/// <value>The psi angle.</value>
		/// <remarks>
		/// If the value is smaller then 0, this value will converted into a 
		/// value between 0 and 360. If the value is bigger then 360, this 
		/// value will converted into a value between 0 and 360, too.
		/// </remarks>
		public virtual double Psi
		{
			get
			{
				double psi;
				Vector3 help = Direction;
				
				// When up points downward, psi is mirrored to pi minus asin, which keeps the view
				// consistent while upside down.
				if (up.z > 0)
				{
					psi = System.Math.Asin(help.z);
				}
				else
				{
					psi = System.Math.PI - System.Math.Asin(help.z);
				}
				
				while (psi < 0.0)
				{
					psi += Util.TWOPI;
				}
				
				while (psi > Util.TWOPI)
				{
					psi -= Util.TWOPI;
				}
				
				return psi * Util.DegreesPerRadian;
			}
			set
			{
				// Setting one angle re-reads the other from the current pose, then orbits the
				// camera.
				SetPhiPsi(Phi, value);
			}
		}
				
		/// <summary>
		/// Sets the phi and psi angle at the same time.
		/// </summary>
		/// <param name="newPhi">phi angle.</param>
		/// <param name="newPsi">psi angle.</param>
		/// <remarks>If the assigned angle are smaller then 0, this value will 
		/// be converted into the value of the angle between 0 and 360. If the 
		/// assigned angles are bigger then 360, this value will be converted 
		/// into the value of the angle between 0 and 360, too.
		/// </remarks>
		public virtual void SetPhiPsi(double newPhi, double newPsi)
		{
			// in rad umwandeln
			double phiTmp = newPhi * Util.RadiansPerDegree;
			// Both angles are wrapped into 0..2pi radians; 450 degrees becomes 90 degrees.
			double psiTmp = newPsi * Util.RadiansPerDegree;
			
			// Normierung der Winkel
			while (phiTmp < 0)
			{
				phiTmp += Util.TWOPI;
			}
			
			while (phiTmp > Util.TWOPI)
			{
				phiTmp -= Util.TWOPI;
			}
			
			while (psiTmp < 0)
			{
				psiTmp += Util.TWOPI;
			}
			
			while (psiTmp > Util.TWOPI)
			{
				psiTmp -= Util.TWOPI;
			}
			
			// if the assigned angle is very near the Z-axis, we have 
			// to add a value to the angle
			if (System.Math.Abs(psiTmp - Util.HALFPI) < 0.01 
				|| System.Math.Abs(psiTmp - Util.T3HALFPI) < 0.01)
			{
				// Psi within 0.01 rad of straight up or down is nudged away, since the view
				// direction would then be parallel to the Z up vector.
				psiTmp += 0.01f;
			}
			
			// create the new up vector
			
			Vector3 vDir = new Vector3();
			// Psi in the front half keeps the up components positive, and the back half flips all
			// of them negative.
			if (psiTmp >= Util.T3HALFPI || psiTmp <= Util.HALFPI)
			{
				vDir.x = System.Math.Abs(up.x);
				vDir.y = System.Math.Abs(up.y);
				vDir.z = System.Math.Abs(up.z);
			}
			else 
			{
				vDir.x = -System.Math.Abs(up.x);
				vDir.y = -System.Math.Abs(up.y);
				vDir.z = -System.Math.Abs(up.z);
			}
			
			
			// compute the new position around the target
			double sinphi = System.Math.Sin(phiTmp);
			double cosphi = System.Math.Cos(phiTmp);
			double sinpsi = System.Math.Sin(psiTmp);
			double cospsi = System.Math.Cos(psiTmp);
			
			// The camera orbits the target at its current distance; only the position moves.
			double distance = position.GetDistanceTo(target);
			
			Vector3 distVector = new Vector3();
			
			distVector.x = (sinphi * cospsi) * distance;
			distVector.y = (cosphi * cospsi) * distance;
			// Spherical to Cartesian: phi=0 and psi=0 give (0, d, 0), so the camera ends up at the
			// target minus d along Y.
			distVector.z = sinpsi * distance;
			
			Vector3 newTarget = target - distVector;
			
			// Replaces the vector instances instead of copying into them.
			up = vDir;
			position = newTarget;
		}

		/// <summary>
		/// Moves the Camera to a new position.
		/// </summary>
		/// <param name="posX">X-Position.</param>
		/// <param name="posY">Y-Position.</param>
		/// <param name="posZ">Z-Position.</param>
		public virtual void MoveTo(double posX, double posY, double posZ)
		{
			Vector3 tmp = new Vector3();
			
			tmp.x = posX - position.x;
			tmp.y = posY - position.y;
			tmp.z = posZ - position.z;
			
			position.x = posX;
			position.y = posY;
			position.z = posZ;
			
			// Moves the target by the same offset, so the view direction and distance stay the
			// same.
			target += tmp;
		}
		#endregion
		
	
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
			if (!(sourceNode is ICameraNode))
			{
				// Any camera node is accepted; field of view is copied without the setter's range
				// checks.
				throw new 
					BaseInvalidOperationException("sourceNode");
			}

			// call base method
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
		
			fieldOfView = ((ICameraNode)sourceNode).FieldOfView;
			// Cloned so the two cameras do not share vector instances.
			position = (Vector3)((ICameraNode)sourceNode).Position.Clone();
			target = (Vector3)((ICameraNode)sourceNode).Target.Clone();
			up = (Vector3)((ICameraNode)sourceNode).Up.Clone();
			
			ortho = ((ICameraNode)sourceNode).Ortho;
		}
    }
}
