/*
 * Defines an abstract set of joint properties that keeps its dimensions, name and comment in one
 * node, held in mNode and exposed as Bough. The constructor creates a default beam node in a new
 * NcTree. Serialization stores the node under the key "Bough", and the dialog copy methods
 * deep-clone it through CopyData. ReadDefaults and WriteDefaults move Width, Height and Name
 * between the node and a configuration category. The dimension and name accessors catch and log
 * any node failure, then return 0 or an empty string.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Resources;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.AECPlus.Elements.Beams
{
    [Serializable]
    public abstract class BaseNcJointProperties : ComponentBaseProperties, ICyDialogDefaultsProvider, ICloneable, ISerializable
    {
        /// <summary>
        /// Backing node shared by every accessor, the copy helpers and serialization.
        /// </summary>
        protected NcNode mNode;

        #region 생성자


        #region 복사 생성자

        /// <summary>
        /// Creates a new tree and a beam node under its root with length 1.0, width 0.1, height 0.2
        /// and material id 1. Default materials are created only on request.
        /// </summary>
        public BaseNcJointProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
          : base(baseObjectType, subType)
        {
            NcTree tree = new NcTree();

            Bough = tree.Root.CreateBeamNode(
             withBeams: true,
             name: @"",
             matrix: new Matrix34(),
             posture: eAxisPosture.axpU,
             length: 1.0,
             width: 0.1,
             height: 0.2,
             matID: 1
             );

            if (createDefaultMaterials)
            {
                CreateDefaultMaterials();
            }
        }


        /// <summary>
        /// Besides the base copy, CopyValuesFrom clones the source node, so the copy does not share
        /// a node with its source.
        /// </summary>
        public BaseNcJointProperties(BaseNcJointProperties source)
          : base(source)
        {
            CopyValuesFrom(source);
        }


        /// <summary>
        /// CopyData with shouldCloneBough false copies nothing. The node comes instead from adding
        /// the given ncNode as a client of a new tree's root, and the result is kept only if it is
        /// an NcNode.
        /// </summary>
        public BaseNcJointProperties(BaseNcJointProperties source, NcNode ncNode)
          : base(source)
        {
            CopyData(this, source, shouldCloneBough: false);

            NcTree tree = new NcTree();

            mNode = tree.Root.AddClient(ncNode) as NcNode;
        }
        #endregion

        #region 파일 읽기/쓰기,복사 생성자

        protected BaseNcJointProperties(
          SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // Reads the node under the same "Bough" key that GetObjectData writes.
            mNode = info.GetValue("Bough", typeof(NcNode)) as NcNode;
        }

        #endregion

        #region override 속성값 리턴

        #endregion

        #endregion

        #region 메모리 관련 함수

        #endregion

        #region 파일 읽기/쓰기,복사

        public override void GetObjectData(
          SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("Bough", mNode);
        }

        #endregion

        #region 생성 복사

        public abstract override object Clone();

        /// <summary>
        /// Clones only when asked and only when the source has a node. Otherwise the destination
        /// keeps whatever node it already had, rather than being cleared.
        /// </summary>
        private static void CopyData(BaseNcJointProperties destination, BaseNcJointProperties source, bool shouldCloneBough)
        {
            if (shouldCloneBough && source.mNode != null)
            {
                destination.mNode = source.mNode.Clone() as NcNode;
            }
        }


        /// <summary>
        /// Overload used by both dialog copy methods; it always asks for a deep clone of the node.
        /// </summary>
        private static void CopyData(BaseNcJointProperties destination, BaseNcJointProperties source)
        {
            CopyData(destination, source, true);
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
        /// A null destination throws, copying to itself does nothing, and a destination of another
        /// type throws. Otherwise the base values are copied first, then the node is cloned into
        /// the destination.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            // A destination of a different type yields null and is rejected by the null check.
            BaseNcJointProperties destinationJointProps = destination as BaseNcJointProperties;

            if (destinationJointProps == null)
            {
                throw new BaseArgumentException("destination is not compatible as source for copying.", "destination");
            }

            base.CopyValuesTo(destination);
            CopyData(destinationJointProps, this);
        }

        /// <summary>
        /// Follows the same rules as CopyValuesTo in the opposite direction, ending with this
        /// object holding a clone of the source node.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                return;
            }

            BaseNcJointProperties sourceJointProps = source as BaseNcJointProperties;

            if (sourceJointProps == null)
            {
                throw new BaseArgumentException("source is not compatible as source for copying.", "source");
            }

            base.CopyValuesFrom(source);
            CopyData(this, sourceJointProps);
        }

        /// <summary>
        /// Returns false only when there is no configuration category; the base result does not
        /// change the return value. A missing or null option falls back to the same values the
        /// constructor uses: width 0.1, height 0.2 and an empty name.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool hasRead = base.ReadDefaults(eventArgs);

            bool bResult = true;

            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category != null)
            {
                CyConfigOption option = category.Options["Width"];

                if (option != null && option.Value != null)
                {
                    mNode.SetParaDouble(Grammar.WDT, (double)option.Value);
                }
                else
                {
                    mNode.SetParaDouble(Grammar.WDT, 0.1);
                }

                option = category.Options["Height"];

                if (option != null && option.Value != null)
                {
                    mNode.SetParaDouble(Grammar.HGT, (double)option.Value);
                }
                else
                {
                    mNode.SetParaDouble(Grammar.HGT, 0.2);
                }

                option = category.Options["Name"];

                if (option != null && option.Value != null)
                {
                    mNode.Name = (string)option.Value;
                }
                else
                {
                    mNode.Name = "";
                }
            }
            else
            {
                bResult = false;
            }

            return bResult;
        }

        /// <summary>
        /// Writes the node's width, height and name back only into options whose current Value is
        /// not null. Returns false only when there is no category.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool haWrite = base.WriteDefaults(eventArgs);

            bool bResult = true;

            CyConfigCategory category = eventArgs.ConfigCategory;

            if(category != null)
            {

                CyConfigOption option = category.Options["Width", true];

                if (option != null)
                {
                    if (option.Value != null)
                    {
                        option.Value = mNode.GetParaDouble(Grammar.WDT);

                    }
                }

                option = category.Options["Height", true];

                if(option != null)
                {
                    if(option.Value != null)
                    {
                        option.Value = mNode.GetParaDouble(Grammar.HGT);
                    }
                }

                option = category.Options["Name", true];

                if(option != null)
                {
                    if(option.Value != null)
                    {
                        option.Value = mNode.Name;
                    }
                }
            }
            else
            {
                bResult = false;
            }

            return bResult;
        }

        #endregion

        #region 외부 인터페이스

        /// <summary>
        /// Returns the sub type passed to the constructor.
        /// </summary>
        public int Typ
        {
            get
            {
                return subType;
            }
        }

        /// <summary>
        /// Gives direct access to the node itself; the node is not copied on get or set.
        /// </summary>
        public NcNode Bough
        {
            get
            {
                return mNode;
            }
            set
            {
                mNode = value;
            }
        }

        /// <summary>
        /// Reads and writes LEN on the node. A failure, such as a null node, is logged; the getter
        /// then returns 0 and the setter leaves the node unchanged.
        /// </summary>
        public double Length
        {
            get
            {
                try
                {
                    return mNode.GetParaDouble(Grammar.LEN);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);

                    return 0;
                }
            }
            set
            {
                try
                {
                    mNode.SetParaDouble(Grammar.LEN, value);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);
                }
            }
        }

        public double Width
        {
            get
            {
                try
                {
                    return mNode.GetParaDouble(Grammar.WDT);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);

                    return 0;
                }
            }
            set
            {
                try
                {
                    mNode.SetParaDouble(Grammar.WDT, value);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);
                }
            }
        }

        public double Height
        {
            get
            {
                try
                {
                    return mNode.GetParaDouble(Grammar.HGT);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);

                    return 0;
                }
            }
            set
            {
                try
                {
                    mNode.SetParaDouble(Grammar.HGT, value);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);
                }
            }
        }

        /// <summary>
        /// Falls back to an empty string when the node cannot be read.
        /// </summary>
        public string Name
        {
            get
            {
                try
                {
                    return mNode.Name;
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);

                    return "";
                }
            }
            set
            {
                try
                {
                    mNode.Name = value;
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Debug);
                }
            }
        }

        /// <summary>
        /// Stores the comment and its list flag in the node's attributes under the key "Comment".
        /// </summary>
        public void SetComment(string value, bool useInList)
        {
            try
            {
                mNode.Attributes.SetValue("Comment", value, useInList);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug); ;
            }
        }

        /// <summary>
        /// Returns what the attribute lookup returns. If it throws, it returns true and leaves both
        /// ref arguments as they were.
        /// </summary>
        public bool GetComment(ref string comment, ref bool useInList)
        {
            try
            {
                return mNode.Attributes.GetValue("Comment", ref comment, ref useInList);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);

                return true;
            }
        }

        #endregion

        #region 내부 인터페이스

        #endregion

        #region 이벤트 프로시저

        #endregion
    }
}
