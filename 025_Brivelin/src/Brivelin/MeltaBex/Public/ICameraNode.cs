/*
 * Declares a COM-visible, cloneable camera scene node. Position, Target and Up are settable both
 * as Vector3 values and per axis. Direction, FieldOfView, Ortho, Phi and Psi are further settable
 * state. SetPhiPsi sets Phi and Psi together, and MoveTo takes a position as three doubles.
 */
using System;
using System.Runtime.InteropServices;
using Brivelin.CyMath;

namespace Brivelin.MeltaBex.Public
{
	[Guid("E3F94A1E-B32E-4739-B6F0-C06E1125D940")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[ComVisible(true)]
	public interface ICameraNode : ISceneNode, ICloneable
	{
		double FieldOfView { get; set; }
		Vector3 Position { get; set; }
		double PositionX { get; set; }
		double PositionY { get; set; }
		double PositionZ { get; set; }
		Vector3 Target { get; set; }
		double TargetX { get; set; }
		double TargetY { get; set; }
		double TargetZ { get; set; }
		Vector3 Direction { get; set; }
		Vector3 Up { get; set; }
		double UpX { get; set; }
		double UpY { get; set; }
		double UpZ { get; set; }
		bool Ortho { get; set; }
		double Phi { get; set; }
		double Psi { get; set; }
		void SetPhiPsi(double newPhi, double newPsi);
		void MoveTo(double posX, double posY, double posZ);
	}
}
