using System;
using System.Drawing;

namespace Brivelin.MeltaBex
{
	/// <summary>
	/// A color of four double components in 0..1: red, green, blue and a, the transparency
	/// (0 opaque, 1 clear; the renderers hand 1 - a on as alpha). A reference type: materials,
	/// lights and lines hold their own instance and copy values in and out of it.
	/// </summary>
	[Serializable]
	public class Color4
	{
		public double r;
		public double g;
		public double b;
		public double a;

		public Color4()
		{
		}

		public Color4(double r, double g, double b)
		{
			Set(r, g, b);
		}

		public Color4(double r, double g, double b, double a)
		{
			Set(r, g, b, a);
		}

		public Color4(Color4 color)
		{
			CopyValuesFrom(color);
		}

		public Color4(Color color)
		{
			CopyValuesFrom(color);
		}

		public void Set(double r, double g, double b)
		{
			this.r = r;
			this.g = g;
			this.b = b;
		}

		public void Set(double r, double g, double b, double a)
		{
			Set(r, g, b);
			this.a = a;
		}

		public void CopyValuesFrom(Color4 color)
		{
			Set(color.r, color.g, color.b, color.a);
		}

		/// <summary>
		/// Takes a System.Drawing.Color; its alpha (opacity) becomes the transparency a.
		/// </summary>
		public void CopyValuesFrom(Color color)
		{
			Set(color.R / 255.0, color.G / 255.0, color.B / 255.0, 1.0 - color.A / 255.0);
		}

		public void CopyValuesTo(Color4 color)
		{
			color.CopyValuesFrom(this);
		}

		/// <summary>
		/// Gives the color as System.Drawing.Color, components clipped to 0..255.
		/// </summary>
		public void CopyValuesTo(out Color color)
		{
			color = Color.FromArgb(ToByte(1.0 - a), ToByte(r), ToByte(g), ToByte(b));
		}

		static int ToByte(double v)
		{
			return (int)Math.Round(Math.Max(0.0, Math.Min(1.0, v)) * 255.0);
		}

		/// <summary>
		/// Clips all four components into 0..1.
		/// </summary>
		public void Clip()
		{
			r = Math.Max(0.0, Math.Min(1.0, r));
			g = Math.Max(0.0, Math.Min(1.0, g));
			b = Math.Max(0.0, Math.Min(1.0, b));
			a = Math.Max(0.0, Math.Min(1.0, a));
		}

		/// <summary>
		/// Clamps the colour into 0..1 (the same as Clip).
		/// </summary>
		public void Normalize()
		{
			Clip();
		}

		/// <summary>
		/// Each of the four components times s.
		/// </summary>
		public static Color4 operator *(Color4 c, double s)
		{
			return new Color4(c.r * s, c.g * s, c.b * s, c.a * s);
		}

		/// <summary>
		/// The component-wise sum; it may exceed 1.
		/// </summary>
		public static Color4 operator +(Color4 x, Color4 y)
		{
			return new Color4(x.r + y.r, x.g + y.g, x.b + y.b, x.a + y.a);
		}

		/// <summary>
		/// 0 when r, g, b and a each differ by no more than epsilon; else the sign of the first
		/// component (in r, g, b, a order) that differs more.
		/// </summary>
		public int CompareTo(Color4 color, double epsilon)
		{
			int c = Compare(r, color.r, epsilon);
			if (c == 0) c = Compare(g, color.g, epsilon);
			if (c == 0) c = Compare(b, color.b, epsilon);
			if (c == 0) c = Compare(a, color.a, epsilon);
			return c;
		}

		static int Compare(double x, double y, double epsilon)
		{
			if (Math.Abs(x - y) <= epsilon) return 0;
			return x < y ? -1 : 1;
		}
	}
}
