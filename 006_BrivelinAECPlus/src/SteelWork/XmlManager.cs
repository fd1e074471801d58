using System.Xml;

namespace Brivelin.AECPlus.SteelWork
{
	/// <summary>
	/// Holds the steel section table: one element per section series, named after the series,
	/// whose entries carry their size in the SectionalSteelShape attribute. The sources ship no
	/// table, so the document starts empty and every lookup finds nothing.
	/// </summary>
	internal class XmlManager
	{
		internal XmlDocument xd = new XmlDocument();

		/// <summary>
		/// The table entry of the given series and size; null when the table has none.
		/// </summary>
		internal XmlNode GetSteelGirderInfo(string series, string size)
		{
			if (xd.DocumentElement == null)
				return null;
			return xd.SelectSingleNode("//" + series + "[@SectionalSteelShape='" + size + "']");
		}
	}
}
