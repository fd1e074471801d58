using System;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath
{
	/// <summary>
	/// Thrown when a polygon has too few points for the operation (Poly2/Poly3 validation).
	/// </summary>
	public class InvalidPolygonException : BaseException
	{
		public InvalidPolygonException(String message) : base(message)
		{
		}
	}
}
