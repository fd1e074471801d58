/*
 * Defines a rafter beam that differs from BeamRafter only in its drawing type and in the localized
 * default name set by its matrix-and-length constructor. Clone gives the copy a new guid, while
 * CloneUndo keeps the original guid.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.AECPlus.Resources;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyMath;

namespace Brivelin.AECPlus.Elements.Beams
{
    [Serializable]
    public class BeamDoubleRafter : BeamRafter, IItemTextProvider
    {
        public BeamDoubleRafter(Document doc, BaseNcBeamProperties properties)
          : base(doc, properties)
        {
        }

        public BeamDoubleRafter(Document doc, BaseNcBeamProperties properties, bool cloneVisuMat)
          : base(doc, properties, cloneVisuMat)
        {
        }

        /// <summary>
        /// The localized name is set after the base constructor has run, so it replaces any name
        /// the properties had.
        /// </summary>
        public BeamDoubleRafter(Document doc, Matrix34 globalMatrix, double axisLen, BaseNcBeamProperties properties)
          : base(doc, globalMatrix, axisLen, properties)
        {
            BeamProperties.Name = ResourceHelper.GetString(T18NStringID.Elements.Common.JOINT_BEAM_DOUBLE_RAFTER);
        }

        #region 기타 객체를 인수로 하는 생성자


        #region 복사 생성자

        public BeamDoubleRafter(BeamDoubleRafter src)
          : base(src)
        {
        }

        #endregion

        #region 파일 읽기/쓰기,복사 생성자

        public BeamDoubleRafter(SerializationInfo info, StreamingContext context)
          : base(info, context)
        {
        }

        #endregion

        #region override 속성값 리턴

        #endregion

        #endregion

        #region 메모리 관련 함수

        #endregion

        #region 파일 읽기/쓰기,복사

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion

        #region 생성 복사

        public override object Clone()
        {
            BeamDoubleRafter clone = new BeamDoubleRafter(this);
            // A fresh guid makes the clone a separate document object; CloneUndo below skips this
            // step so its copy keeps the same identity.
            clone.objectGuid = Guid.NewGuid();

            return clone;
        }

        public override object CloneUndo()
        {
            BeamDoubleRafter clone = new BeamDoubleRafter(this);

            return clone;
        }

        #endregion

        #region 업데이트

        #endregion

        #region 커맨드(Undo,Redo)

        #endregion

        #region 프로퍼티

        #endregion

        #region 연관

        #endregion

        #region 뷰

        #endregion

        #region 멤버 변수

        #endregion

        #region 메소드 오버라이딩

        /// <summary>
        /// Reports the double-rafter drawing type in place of the one inherited from BeamRafter.
        /// </summary>
        public override eBeamDrawingType BeamDrawingType
        {
            get { return eBeamDrawingType.eBeamDoubleRafter; }
        }

        #endregion

        #region 외부 인터페이스

        #endregion

        #region 내부 인터페이스

        #endregion

        #region 메시지 프로시저

        #endregion

        #region 이벤트 프로시저

        #endregion
    }
}
