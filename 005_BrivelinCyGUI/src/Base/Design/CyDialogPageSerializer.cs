using System.ComponentModel.Design.Serialization;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// Designer serializer of a dialog page: hands both directions to the serializer of the base
	/// type.
	/// </summary>
	internal class CyDialogPageSerializer : CodeDomSerializer
	{
		private CodeDomSerializer GetBaseSerializer(IDesignerSerializationManager manager)
		{
			return (CodeDomSerializer)manager.GetSerializer(typeof(CyDialogPage).BaseType, typeof(CodeDomSerializer));
		}

		public override object Deserialize(IDesignerSerializationManager manager, object codeObject)
		{
			return GetBaseSerializer(manager).Deserialize(manager, codeObject);
		}

		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			return GetBaseSerializer(manager).Serialize(manager, value);
		}
	}
}
