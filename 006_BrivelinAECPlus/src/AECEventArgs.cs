/*
 * Carries an arbitrary payload to event handlers plus a returnedData slot for results; description
 * defaults to eBeforeConstructGeometrie unless the two-argument constructor sets it.
 */
using Brivelin.AECPlus;
using System.Windows.Forms;

namespace Brivelin.AECPlus
{
	/// <summary>
	/// Summary description for AECEventArgs.
	/// </summary>
	public class AECEventArgs
	{
		public object data;
		public object returnedData;

		public eAECEventArgsDescription description = eAECEventArgsDescription.eBeforeConstructGeometrie;
		public AECEventArgs(object data)
		{
			this.data = data;
		}

		public AECEventArgs(object data, eAECEventArgsDescription des)
		{
			this.data = data;
			description = des;
		}
	}
}
