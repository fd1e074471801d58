/*
 * Declares the COM-visible scene graph node. It covers naming and GUID identity, parent and child
 * links, visibility, selection and snapping flags, transforms, bounds, material and display list
 * access, and measurement, line and text data. It also declares cloning, chunk serialization, ray
 * picking and geometry edits. The fixed Guid, the dual interface type and the numbered DispId
 * attributes let COM clients bind through either the vtable or the dispatch ID. Reordering members
 * or renumbering the IDs therefore breaks callers that are already compiled. Children are reached
 * by int index through ChildCount and GetChild, or located with FindChild.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

namespace Brivelin.MeltaBex.Public
{
  [Guid("28C19D3D-2BEE-424f-A3D6-66B2E6E6FCAE")]
  [InterfaceType(ComInterfaceType.InterfaceIsDual)]
  [ComVisible(true)]
  public interface ISceneNode: ICloneable
  {
    [DispId(1)]
    String
    Name
    {
      get;
			set;
    }
    [DispId(2)]
    Guid
    NameGUID
    {
      get;
      set;
    }
    [DispId(3)]
    ISceneNode
    Parent
    {
      get;
      set;
    }
    [DispId(4)]
    ISceneNode
    Root
    {
      get;
    }
    [DispId(5)]
    int
    ChildCount
    {
      get;
    }
    [DispId(6)]
    bool
    IsInternal
    {
      get;
      set;
    }
    [DispId(7)]
    bool
    Visible
    {
      get;
      set;
    }
    [DispId(8)]
    Transform3D
    LocalTransform
    {
      get;
    }
    [DispId(9)]
    Transform3D
    TextureTransform
    {
      get;
    }
    [DispId(10)]
    Transform3D
    WorldTransform
    {
      get;
    }
    [DispId(11)]
    ITransformControl
    TransformControl
    {
      get;
    }
    [DispId(12)]
    IBounds
    LocalBounds
    {
      get;
    }
    [DispId(13)]
    IBounds
    WorldBounds
    {
      get;
    }
    [DispId(14)]
    bool
		Drawable
    {
      get;
    }
    [DispId(15)]
    ISceneNodeFactory
    Factory
    {
      get;
    }
    [DispId(16)]
    IDisplayList
    DisplayList
    {
      get;
    }
    [DispId(17)]
    bool
    Selectable
    {
			get;
			set;
    }
    [DispId(18)]
    bool
    Selected
    {
			get;
			set;
    }
    [DispId(19)]
    bool
    Transparent
    {
			get;
			set;
    }
    [DispId(20)]
    bool
    Highlighted
    {
			get;
			set;
    }
    [DispId(21)]
    bool
    Moveable
    {
			get;
			set;
    }
    [DispId(22)]
    IMaterial
		Material
    {
			get;
			set;
    }
    [DispId(23)]
    double
		DefaultZ
    {
			get;
			set;
    }
    [DispId(24)]
    DropMode
		DropMode
    {
      get;
      set;
    }
    [DispId(25)]
    System.Guid
		GUID
    {
      get;
      set;
    }
    [DispId(26)]
    String
    GuidString
    {
      get;
      set;
    }
    [DispId(27)]
    bool
		HasSnapPoints
    {
      get;
    }
    [DispId(28)]
    IVector3List
		SnapPoints
    {
      get;
    }
    [DispId(29)]
    bool
		SnapSource
    {
      get;
      set;
    }
    [DispId(30)]
    bool
		SnapTarget
    {
      get;
      set;
    }
    [DispId(31)]
    bool
		HasGhost
    {
			get;
			set;
    }
    [DispId(32)]
    Vector3
		GhostOffset
    {
			get;
			set;
    }
    [DispId(33)]
    bool
		IsSelected
    {
      get;
    }
    [DispId(34)]
    bool
		IsTransparent
    {
      get;
    }
    [DispId(35)]
    bool
		IsHighlighted
    {
      get;
    }
    [DispId(36)]
    IFileChunkList
		NonVisualChunks
    {
      get;
    }
    [DispId(37)]
    bool
		HasLightSource
    {
      get;
    }
    [DispId(38)]
    object
		Tag
    {
      get;
      set;
    }
    [DispId(39)]
    bool
		LockDispose
    {
      get;
      set;
    }
    [DispId(40)]
    int
		SolidMaterialIndex
    {
      get;
      set;
    }
    [DispId(41)]
    bool
		HasMeasures
    {
      get;
    }
    [DispId(42)]
    IMeasurement3DList
		Measures
    {
      get;
    }
    [DispId(43)]
    bool
		HasLines3D
    {
      get;
    }
    [DispId(44)]
    IColoredLine3List
		Lines3D
    {
      get;
    }
    [DispId(45)]
    event EventHandler
		BoundsChanged;
    /// <summary>
    /// This overload sits beside ICloneable.Clone. Its two flags choose separately whether
    /// materials and textures are cloned, and it returns ISceneNode, so callers need no cast from
    /// object.
    /// </summary>
    [DispId(46)]
    ISceneNode
		Clone(bool cloneMaterials, bool cloneTextures);
    /// <summary>
    /// CopyFrom and CopyTo take the same two clone flags and differ only in which node is the
    /// source and which is the target.
    /// </summary>
    [DispId(47)]
    void
		CopyFrom(
		ISceneNode sourceNode,
		bool cloneMaterials,
		bool cloneTextures);
    [DispId(48)]
    void
		CopyTo(
		ISceneNode targetNode,
		bool cloneMaterials,
		bool cloneTextures);
    [DispId(49)]
    ISceneNode
		GetChild(int index);
    [DispId(50)]
    int
		AddChild(ISceneNode node);
    [DispId(51)]
    void
		RemoveChild(ISceneNode node);
    [DispId(52)]
    void
		RemoveChildren();
    [DispId(53)]
    int
		FindChild(ISceneNode node);
    [DispId(54)]
    void
		Render(IRenderer target);
    /// <summary>
    /// WriteChunk and ReadChunk form the stream pair. WriteChunk reports an int, while ReadChunk is
    /// handed a dataLen and reports success as a bool.
    /// </summary>
    [DispId(55)]
    int
    WriteChunk(System.IO.Stream inStream);
    [DispId(56)]
    bool
    ReadChunk(System.IO.Stream inStream, int dataLen);
    [DispId(57)]
    bool
		IntersectsRay(
		Ray r);
    /// <summary>
    /// node is passed by ref and face as out. pos, nrm and tex have no ref or out modifier, so
    /// whether the caller sees values written to them depends on Vector3 and Vector2 being
    /// reference types.
    /// </summary>
    [DispId(58)]
    bool
		GetRayIntersection(
		Ray r,
		ref ISceneNode node,
		Vector3 pos,
		Vector3 nrm,
		Vector2 tex,
		out int face);
    [DispId(59)]
    void
		HardTranslate(Vector3 trans);
    [DispId(60)]
    void
		HardCenterObject();
    [DispId(61)]
    void
		ApplyTransformToGeometry();
    [DispId(62)]
    void
		InvalidateTransform(bool recurse);
    [DispId(63)]
    void
		InvalidateBounds(bool recurse);
    [DispId(64)]
    void
		ExtractLights(ISceneNodeList outLights);
    [DispId(65)]
    Vector3
		GetWorldPosition();
    /// <summary>
    /// Hands back three out doubles instead of a Vector3 return value. GetWorldExtends2 follows the
    /// same pattern beside GetWorldExtends.
    /// </summary>
    [DispId(66)]
    void
		GetWorldPosition2(out double x, out double y, out double z);
    [DispId(67)]
    Vector3
		GetWorldExtends();
    [DispId(68)]
    void
		GetWorldExtends2(out double x, out double y, out double z);
    [DispId(69)]
    void
		ExtractMaterials(IMaterialList mats);
    /// <summary>
    /// curID is passed by ref, so any change the implementation makes to it is visible to the
    /// caller after the call. The overload without it has its own DispId, 71.
    /// </summary>
    [DispId(70)]
    void
		ReassignMaterials(IMaterialList mats, ref int curID);
    [DispId(71)]
    void
		ReassignMaterials(IMaterialList mats);
    [DispId(72)]
    int
		CountMaterials();
    [DispId(73)]
    void
		WeldMaterials();
    [DispId(74)]
    void
		WeldGeometry();
    /// <summary>
    /// Each RevertFaces overload needs its own DispId (75 and 76), because two members of one
    /// dispatch interface cannot share a number.
    /// </summary>
    [DispId(75)]
    void
		RevertFaces();
    [DispId(76)]
    void
		RevertFaces(bool revertNormals);
    [DispId(77)]
    void
		ExtractSnapPoints(IVector3List points, bool transformed);
    [DispId(78)]
    void
		RecalcNormals();
    [DispId(79)]
    void
		RecalcTexcoords(TextureMode mode);
    [DispId(80)]
    void
		ScaleTexcoords(double su, double sv);
    [DispId(81)]
    void
		GetFaceBorderInfo(int face, out bool aSharp, out bool bSharp, out bool cSharp);
    /// <summary>
    /// The DispIds rise without gaps from 1 to 83, so a member added later would take 84.
    /// </summary>
    [DispId(82)]
    bool
    HasTexts
    {
      get;
    }
    [DispId(83)]
    IText3DList
    Texts
    {
      get;
    }
  }
}
