using System;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Thrown when a shape is given a size or distance that defines no valid shape.
	/// </summary>
	public class InvalidShapeException : BaseException
	{
		public InvalidShapeException(String message) : base(message)
		{
		}
	}
}
