/*
 * Label text that refuses any language-change modification and, once references are rebuilt after
 * loading, records itself in AECManager.UnparentedObjects if it has no parent. Plain clones get a
 * fresh GUID, while undo clones keep the source's GUID.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Model {
	[Serializable]
	public class BRoomText : BChildText {
		public BRoomText(Document doc, BaseObject parentObject, IView view, TextProperties properties) : base(doc, parentObject, view, properties, true, typeof(BRoomText), 0) {
		}

		/// <summary>
		/// Copy constructor keeps the source GUID, so CloneUndo yields an object whose
		/// identity matches the source.
		/// </summary>
		public BRoomText(BRoomText source) : base(source) {
			this.objectGuid = source.objectGuid;
		}

        /// <summary>
        /// Deserialization constructor; all state is restored by the base class.
        /// </summary>
        protected BRoomText(SerializationInfo info, StreamingContext context) : base(info, context) {
        }

		public override bool IsMutableBy(Modifications modification) {
			if (!base.IsMutableBy(modification)) {
				return false;
			} else if (FlagSet.AnyFlagsSet(modification, Modifications.LANGUAGE_CHANGE)) {
				return false;
			} else {
				return true;	
			}
		}

        public override void OnReconstructReferences() {
            base.OnReconstructReferences();

            // Parent is only checked after base has rebuilt references.
            if (Parent == null) {
                CyAEC.AECManager.UnparentedObjects.Add(this);
            }
        }

		public override object Clone() {
			// The initializer runs after the copy constructor, so the copied GUID is replaced.
			return new BRoomText(this) { objectGuid = Guid.NewGuid() };
		}

		public override object CloneUndo() {
			return new BRoomText(this);
		}

		public override string GetTypeName(TypeNameCase nameCase) {
			switch (nameCase) {
				// Any case without its own branch uses the base class's name.
				default:
					return base.GetTypeName(nameCase);
				case TypeNameCase.Capitalized:
					return ResourceHelper.GetString(A.PP.L(1812));
				case TypeNameCase.Pluralized:
					return ResourceHelper.GetString(A.PP.L(22232));
				case TypeNameCase.Lower:
					return ResourceHelper.GetString(A.PP.L(22193));
			}
		}
    }
}
