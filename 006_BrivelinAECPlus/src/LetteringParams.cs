/*
 * Mutable settings holder: the constructor sets lineTop, distance and position both start at 0.5,
 * and borderFill starts as an empty white fill.
 */
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.AECPlus
{
	/// <summary>
	/// Summary description for LetteringParams.
	/// </summary>
	public class LetteringParams
	{
		public bool		lineTop		= true;
		public double	distance	= 0.5;
		public double	position	= 0.5;



		public FillProperties borderFill = new FillProperties(FillStyle.Empty, Color.White);
		
		public LetteringParams(bool lineTop)
		{
			this.lineTop = lineTop;
		}
	}
}
