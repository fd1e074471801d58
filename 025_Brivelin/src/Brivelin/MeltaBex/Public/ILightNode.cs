/*
 * Declares a cloneable light scene node with no COM attributes. Its properties fall into groups,
 * each headed by a read-only Has flag: ambient, position, direction, cone and distance
 * attenuation. Colour, intensity, power and shadow settings sit outside those groups.
 */
using System;
using Brivelin.CyMath;

namespace Brivelin.MeltaBex.Public
{
	public interface ILightNode : ISceneNode, ICloneable
	{
		bool Enabled { get; set; }
		Color4 LightColor { get; set; }
		double Intensity { get; set; }

		bool HasAmbient { get; }
		double AmbientIntensity { get; set; }

		bool HasPosition { get; }
		Vector3 Position { get; set; }

		bool HasDirection { get; }
		Vector3 Direction { get; set; }

		bool HasCone { get; }
		double CutoffAngle { get; set; }
		double CutoffExponent { get; set; }

		bool HasDistanceAttenuation { get; }
		double ConstantAttenuation { get; set; }
		double LinearAttenuation { get; set; }
		double QuadraticAttenuation { get; set; }

		double Power { get; set; }
		
		bool CastsShadows { get; set; }
		double Radius { get; set; }
		int ShadowSamples { get; set; }
		bool CastsSmoothShadows { get; set; }
	}
}
