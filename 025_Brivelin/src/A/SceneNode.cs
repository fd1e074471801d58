using System;
using System.IO;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.IO;

using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Geometry;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.SceneGraph;

namespace A {

	/// <summary>
	/// Implements a basic ISceneNode.
	/// </summary>
	internal class SceneNode : ISceneNode {

		//--active fields

		// raised when the bounds have changed
		public virtual event System.EventHandler BoundsChanged;

		// internal ID

		/// <summary>
		/// Internally used GUID for the node's name
		/// </summary>
		protected Guid nameGUID = System.Guid.NewGuid();

		//--passive fields

		// parent node
		private ISceneNode parent;

		// child nodes
		private SceneNodeList childNodes = new SceneNodeList();

		// visibility
		private bool visible = true;

		// cached world transform
		private Transform3D cachedWorldTransform = new Transform3D();
		private bool  worldTransformDirty = true;

		// the node's factory
		private ISceneNodeFactory factory;

		// transform used to position this node in 3D space
		private Transform3D localTransform = new Transform3D();

		// cached world bounds
		private IBounds cachedWorldBounds = null;
		private bool    worldBoundsDirty = true;

		// node type (internal/user)
		private bool isInternal = false;

		// selection state
		private bool selected = false;

		// non-visual chunks
		private FileChunkList nonVisualChunks = null;

		// transform control
		private ITransformControl transformControl = new Brivelin.MeltaBex.TransformControl();

		// default height: used for moving an object
		private double defaultZ = 0.0; // default Z for mouse action

		// node can be picked
		private bool selectable = false;

		// node can be moved
		private bool moveable = false;

		// this node's global identifier
		private Guid globalIdentifier = System.Guid.NewGuid();

		// ghost offset: used in case of ghost objects
		private Vector3 ghostOffset = new Vector3();

		// ghost node flag
		private bool ghost = false;

		// snap points
		private Vector3List snapPoints = null;

		// this node is a snap point source
		private bool snapSource = false;

		// this node is a snap point target
		private bool snapTarget = false;

		// highlight flag
		private bool highlight = false;

		// solid material index
		private int solidIndex = -1;
		// 3D measures
		private Measurement3DList measures = null;

		// 3d texts
		private Text3DList texts = null;

		// lines
		private ColoredLine3List lines3 = null;

		// drop mode
		private DropMode dropMode = DropMode.DropAfterSelection;


		// transparency state
		private bool transparency = false;

		// this is for temporary storage
		private object tag = null;

		// lock disposal
		private bool lockDispose = false;

		// texture transform
		private Transform3D textureTransform = new Transform3D();

		//--constructors: initialize with a factory reference

		/// <summary>
		/// Creates a new scene node.
		/// </summary>
		/// <param name="factory">The factory to create this node.</param>
		public SceneNode(ISceneNodeFactory factory) {

			// store reference
			this.factory = factory;

			// connect transform objects
			transformControl.Target = this;
			// Every change to the local transform marks the world transform of this node and all
			// its descendants as dirty, and through that marks the bounds dirty up to the root.
			localTransform.Changed += new EventHandler(onLocalTransformChanged);

			// default the node's visual name
			Dictionary.AddEntry(nameGUID, "");

		}

		//--implementation: ICloneable

		/// <summary>
		/// Clones this scene node.
		/// </summary>
		/// <returns>This method returns a copy of this scene node.</returns>
		/// <remarks>The clone will be a copy of this scene node, but it will not become 
		/// a child of another scene node, even if this node has a parent.</remarks>
		public virtual object Clone() {
			return Clone(false, false);
		}

		//--implementation: ISceneNode

		/// <summary>
		/// Gets/sets the name of this scene node.
		/// </summary>
		/// <value>
		/// <c>Name</c> contains an alias name for this scene node.
		/// Debuggers may want to use this scene node with an appropiate name that
		/// reports the purpose of this scene node.
		/// </value>
		/// <remarks>
		/// Set <c>Name</c> with a simple string to associate this string 
		/// with this scene node.
		/// <para/> 
		/// Please note that this string may be saved with your document, if you
		/// call <see cref="ISceneGraph.SaveToStream"/> with <c>binary</c> set to <c>false</c>.
		/// It is not guaranteed that the document will be saved, because <c>vsgw</c>
		/// may save only visual properties with <c>ISceneGraph.SaveToStream()</c>.
		/// <para/>If you need to permanently store properties of your scene node's, please create
		/// your own scene node type and use the non visual chunking capabilities.
		/// </remarks>
		virtual public string Name {
			get { 
				return Brivelin.PrilaZo.Globalization.Dictionary.GetEntry(this.nameGUID) as string;
			}
			set {
				Dictionary.SetEntry(this.nameGUID, value);
			}
		}

		/// <summary>
		/// Returns the GUID for <see cref="Name"/> string partner in the MeltaBex language system.
		/// </summary>
		/// <value>
		/// <c>NameGUID</c> returns the name of this scene node for language resources.
		/// </value>
		/// <remarks>
		/// The <see cref="Name"/> property returns or sets your own name for this scene node.
		/// <para/>
		/// Use the <see cref="NameGUID"/> to retrieve or set the name for this 
		/// scene node in the MeltaBex language system. 
		/// </remarks>
		virtual public Guid NameGUID {
			get { return this.nameGUID; }
			set { this.nameGUID = value; }
		}


		/// <summary>
		/// Gets/sets this scene nodes parent.
		/// </summary>
		/// <value>
		/// This property always contains the parent scene node, or null if we have no parent.
		/// </value>
		/// <remarks>
		/// Set <c>Parent</c> with a <c>null</c> scene node reference to remove a scene node
		/// from its current parent scene node. 
		/// When you add a scene node to your scene graph, as a direct child of an 
		/// <see cref="ISceneGraph"/>, don't forget to call <see cref="ISceneGraph.AddObject(ISceneNode)"/>.
		/// </remarks>
		virtual public ISceneNode Parent {
			get {
				return this.parent;
			}
			set {
				// equal references?
				if(value == this.parent) {
					return;
				}

				// detect self reference
				if(this == value) {
					throw new BaseArgumentException(LN.L(241478)/*"Can't set reference to self."*/);
				}

				// going to be reparented to root
				if(this.parent == null && value != null) {

					// inform all SG's
					foreach(ISceneGraph sg in SceneManager.SceneGraphs) {
						// This notification runs only on the step from no parent to a parent,
						// before the node leaves the old parent; moving a node between two parents
						// does not notify the scene graphs.
						sg.ObjectReparented(this);
					}

					// inform all renderers
					foreach(IRenderer r in SceneManager.Renderers) {
						// argument not needed
						r.ObjectTransformed(null);
					}

				}

				// remove from old parent
				if(this.parent != null) {

					ISceneNode o = this.parent;
					// The parent field is cleared before RemoveChild because RemoveChild sets
					// node.Parent = null; with the field already null that setter returns at once
					// instead of calling RemoveChild on the old parent a second time.
					this.parent = null;
					o.RemoveChild(this);

				}

				// keep value
				this.parent = value;

				// add ourselfes to the new parent
				if(this.parent != null) {
					// AddChild sets node.Parent = this again, but the field already equals the new
					// parent, so that setter returns at its first check and the two setters do not
					// recurse.
					parent.AddChild(this);
				}

			}
		}

		/// <summary>
		/// Gets this scene node's root object. 
		/// </summary>
		/// <value>
		/// This property always contains the root scene node, or the calling instance, 
		/// if this instance does not have a parent.
		/// </value>
		virtual public ISceneNode Root {
			get {
				// Root is found by recursion up the parent chain, once for each level.
				return (parent == null ? this : parent.Root);
			}
		}

		/// <summary>
		/// Returns the number of child nodes.
		/// </summary>
		/// <value>Gets the number of child nodes this node has.</value>
		virtual public int ChildCount {
			get { 
				return childNodes.Count; 
			}
		}

		/// <summary>
		/// Gets/sets the internal or user state of this scene node.
		/// </summary>
		/// <value>
		/// <c>IsInternal</c> returns <c>true</c> if this scene node is an internal node, 
		/// and if it does not appear in the scene graph.
		/// </value>
		virtual public bool IsInternal {
			get {
				return (isInternal || (parent != null && parent.IsInternal));
			}
			set {
				isInternal = value;
			}
		}

		/// <summary>
		/// Gets/sets the visibility of this scene node.
		/// </summary>
		/// <value>
		/// <c>IsVisible</c> returns <c>true</c> if this scene node is temporary
		/// visible in the scene graph. <c>IsVisible</c> defaults to the exact state 
		/// that we last set using method set_IsVisible().
		/// </value>
		/// <remarks>
		/// Note that we check our parent if applicable. If our parent node is not visible,
		/// we do not display our own content.
		/// </remarks>
		virtual public bool Visible {
			get {
				return (parent != null && !parent.Visible ? false : visible);
			}
			set {
				if(this.visible != value) {

					this.visible = value;

					// used to update our visibility
					foreach(IRenderer r in SceneManager.Renderers) {
						// argument not needed
						r.ObjectTransformed(null);
					}

				}
			}
		}

		/// <summary>
		/// Gets the tranformation used to transform this node.
		/// </summary>
		virtual public Transform3D LocalTransform {
			get { return this.localTransform; }
		}

		/// <summary>
		/// Gets the texture transform used by this scene node.
		/// </summary>
		virtual public Transform3D TextureTransform {
			get { return this.textureTransform; }
		}

		/// <summary>
		/// Gets the total transformation which is required to transform this node.
		/// </summary>
		/// <value>
		/// <c>WorldTransform</c> contains the total transform.
		/// A simple map using the inverse of this matrix will transform an object
		/// from this node's local coordinate system into its parent coordinate system.
		/// </value>
		virtual public Transform3D WorldTransform {
			get {
				// check dirty state
				if(worldTransformDirty) {
					updateWorldTransform();
				}

				// return cached value
				return this.cachedWorldTransform; 
			}
		}

		/// <summary>
		/// Gets the global transform control. 
		/// </summary>
		virtual public ITransformControl TransformControl {
			get { return this.transformControl; }
		}

		/// <summary>
		/// Gets the local bounds.
		/// </summary>
		virtual public IBounds LocalBounds {
			get {
				return null;
			}
		}

		/// <summary>
		/// Gets this object's world space bounds.
		/// </summary>
		virtual public IBounds WorldBounds {
			get {

				// update world transform
				if (worldTransformDirty) {
					updateWorldTransform();
				}

				// update bounds
				if (worldBoundsDirty) {
					updateWorldBounds();
				}

				// return cached bounds
				return this.cachedWorldBounds;
			}
		}

		/// <summary>
		/// Returns true if we are a drawable node.
		/// </summary>
		/// <remarks>
		/// <para>A drawable node is a node which displays itself as a part
		/// of the scene graph. Because the scene graph would not render  
		/// a non-drawable node, this property is useful to detect scene 
		/// nodes that have a visual representation.</para>
		/// </remarks>
		virtual public bool Drawable {
			get {
				return false;
			}
		}

		/// <summary>
		/// Returns this node's factory.
		/// </summary>
		virtual public ISceneNodeFactory Factory {
			get { return factory; }
		}

		/// <summary>
		/// Gets this scene node's display list
		/// </summary>
		virtual public IDisplayList DisplayList {
			get { return null; }
		}

		/// <summary>
		/// Defines whether this node can be selected by the user.
		/// </summary>
		virtual public bool Selectable {
			get { return selectable; }
			set { selectable = value; }
		}

		/// <summary>
		/// Defines whether this node is selected.
		/// </summary>
		virtual public bool Selected {
			get { return selected; }
			// Selection can be set only while the node is selectable; setting true on a node that
			// cannot be selected clears it.
			set { selected = (Selectable && value ? true : false); }
		}

		/// <summary>
		/// Defines whether this node should be drawn transparent.
		/// </summary>
		virtual public bool Transparent {
			get { return transparency; }
			set { transparency = value; }
		}

		/// <summary>
		/// Returns true if this node should be rendered in highlighted mode.
		/// </summary>
		virtual public bool Highlighted {
			get { return highlight; }
			set { highlight = value; }
		}

		/// <summary>
		/// Returns true if this node can be relocated in 3D space,
		/// by using the 3D mouse.
		/// </summary>
		virtual public bool Moveable {
			get { return moveable; }
			set { moveable = value; }
		}

		/// <summary>
		/// Gets/sets the material associated with this node.
		/// </summary>
		virtual public IMaterial Material {
			get { return null; }
			set { ; }
		}

		/// <summary>
		/// The default Z position for user interface actions.
		/// </summary>
		virtual public double DefaultZ {
			get { return defaultZ; }
			set { defaultZ = value; }
		}

		/// <summary>
		/// Defines which part of the object is visible while a drag is
		/// performed on this object.
		/// </summary>
		virtual public DropMode DropMode {
			get { return this.dropMode; }
			set { this.dropMode = value; }
		}

		/// <summary>
		/// Gets/sets the unique ID of this instance.
		/// </summary>
		virtual public System.Guid GUID {
			get {
				return globalIdentifier;
			}
			set {
				// store old value
				Guid oldValue = globalIdentifier;

				// change GUID
				globalIdentifier = value;

				// tell the scene manager
				SceneManager.OnSceneNodeGuidChanged(this, oldValue, this.globalIdentifier);
			}
		}

		/// <summary>
		/// Gets/sets a string representation of this scene node's 
		/// unique identifier. Uses <see cref="System.Guid.ToString"/> 
		/// and the <see cref="System.Guid(string)"/> constructor
		/// to accomplish the string conversion.
		/// </summary>
		virtual public string GuidString {
			get {
				return globalIdentifier.ToString();
			}
			set {
				// This sets the field directly, so unlike the GUID setter the scene manager is not
				// told about the change.
				globalIdentifier = new System.Guid(value);
			}
		}

		/// <summary>
		/// Returns true if this node contains any snap points.
		/// </summary>
		virtual public bool HasSnapPoints {
			get {
				return (snapPoints != null && snapPoints.Count > 0);
			}
		}

		/// <summary>
		/// Returns this node's snap points.
		/// </summary>
		virtual public IVector3List SnapPoints {
			get {
				if(snapPoints == null) {
					snapPoints = new Vector3List();
				}
				return this.snapPoints;
			}
		}

		/// <summary>
		/// Gets/sets the snap source bit.
		/// </summary>
		virtual public bool SnapSource {
			get { return this.snapSource; }
			set { snapSource = value; }
		}

		/// <summary>
		/// Gets/sets the snap target bit.
		/// </summary>
		virtual public bool SnapTarget {
			get { return this.snapTarget; }
			set { snapTarget = value; }
		}

		/// <summary>
		/// Gets/sets this node's ghost flag.
		/// </summary>
		/// <value>
		/// <c>HasGhost</c> is <c>true</c> while this object is a ghost, <c>false</c> otherwise.
		/// </value>
		/// <remarks>
		/// <see href="UserInterfaceDrag.htm">Handling a drag action using MeltaBex<sup>2</sup></see> describes
		/// how to deal with ghost objects.
		/// </remarks>
		virtual public bool HasGhost {
			get {
				return
					(parent != null && parent.HasGhost)
					||
					(this.ghost);
			}
			set {
				ghost = value;
			}
		}

		/// <summary>
		/// Gets the ghost offset.
		/// </summary>
		/// <value>
		/// This property returns the offset which was applied to the geometry
		/// while this object was dragged.
		/// </value>
		/// <remarks>
		/// <see href="UserInterfaceDrag.htm">Handling a drag action using MeltaBex<sup>2</sup></see> describes
		/// how to deal with ghost objects.
		/// </remarks>
		virtual public Vector3 GhostOffset {
			get {
				if(parent != null && parent.HasGhost) {
					return parent.GhostOffset;
				}
				else {
					return this.ghostOffset;
				}
			}
			set { 
				ghostOffset.CopyValuesFrom(value);
			}
		}

		/// <summary>
		/// Returns true if this node or one of it's parents is selected.
		/// </summary>
		virtual public bool IsSelected {
			get { return selected || (parent != null && parent.IsSelected); }
		}

		/// <summary>
		/// Returns true if this node or one of it's parents is currently transparent.
		/// </summary>
		virtual public bool IsTransparent {
			get { 
				return transparency || (parent != null && parent.IsTransparent); 
			}
		}

		/// <summary>
		/// Returns true if this node or one of it's parents need to be highlighted.
		/// </summary>
		virtual public bool IsHighlighted {
			get {
				return (highlight || (parent != null && parent.IsHighlighted));
			}
		}

		/// <summary>
		/// Returns the FileChunkList of this node. The return value is not <c>null</c> 
		/// only if you have added at least one file chunk to the list.
		/// </summary>
		virtual public IFileChunkList NonVisualChunks {
			get {
				if(nonVisualChunks == null) {
					nonVisualChunks = new FileChunkList();
				}
				return this.nonVisualChunks;
			}
		}

		/// <summary>
		/// Returns true if this node is a light or contains at least by 
		/// one child light node.
		/// </summary>
		virtual public bool HasLightSource {
			get {
				if(this is ILightNode) {
					return true;
				}
				for(int i = 0;i < childNodes.Count;i++) {
					if(childNodes[i] != null && childNodes[i].HasLightSource)  {
						return true;
					}
				}
				return false;
			}
		}

		/// <summary>
		/// Internally used reference to an object.
		/// </summary>
		virtual public object Tag {
			get { return this.tag; }
			set { this.tag = value; }
		}

		/// <summary>
		/// Gets and sets the lock state of this node. If <c>LockDispose</c> is set to true,
		/// the node will never be disposed by the meltabex scene manager.
		/// </summary>
		/// <value>
		/// If <c>LockDispose</c> is set to true,
		/// the node will never be disposed by the meltabex scene manager.
		/// </value>
		virtual public bool LockDispose {
			get { return lockDispose || (parent != null && parent.LockDispose); }
			set { this.lockDispose = value; }
		}

		/// <summary>
		/// Returns the index in the material list of a solid body to use.
		/// This implements 2 sided, flatshaded materials.
		/// </summary>
		virtual public int SolidMaterialIndex {
			get { return solidIndex; }
			set { solidIndex = value; }
		}

		/// <summary>
		/// Returns true if this node contains measures.
		/// </summary>
		virtual public bool HasMeasures {
			get {
				return (measures != null && measures.Count > 0);
			}
		}

		/// <summary>
		/// Returns the measures of this node.
		/// </summary>
		virtual public IMeasurement3DList Measures {
			get {
				if(measures == null) {
					measures = new Measurement3DList();
				}
				return this.measures;
			}
		}

		/// <summary>
		/// Returns true if this node contains texts.
		/// </summary>
		virtual public bool HasTexts {
			get {
				return (texts != null && texts.Count > 0);
			}
		}

		/// <summary>
		/// Returns the texts of this node.
		/// </summary>
		virtual public IText3DList Texts {
			get {
				if(texts == null) {
					texts = new Text3DList();
				}
				return this.texts;
			}
		}

		/// <summary>
		/// Returns true if this node contains 3D lines.
		/// </summary>
		virtual public bool HasLines3D {
			get {
				return (lines3 != null && lines3.Count > 0);
			}
		}

		/// <summary>
		/// Returns the 3D lines of this node.
		/// </summary>
		virtual public IColoredLine3List Lines3D {
			get {
				if (lines3 == null) {
					lines3 = new ColoredLine3List();
				}
				return this.lines3;
			}

		}

		//--members

		/// <summary>
		/// Creates a copy of this scene node using the node's factory.
		/// </summary>
		/// <param name="cloneMaterials">
		/// Specify <c>true</c> to clone materials of the source instance.
		/// </param>
		/// <param name="cloneTextures">
		/// Specify <c>true</c> to clone textures of the source instance.
		/// </param>
		/// <returns>The new scene node.</returns>
		virtual public ISceneNode Clone(bool cloneMaterials, bool cloneTextures) {

			// create a node of the same kind
			ISceneNode copy = SceneManager.CreateSceneNode(Factory.Name);

			// copy our values
			copy.CopyFrom(this, cloneMaterials, cloneTextures);

			return copy;

		}

		/// <summary>
		/// Copies all properties from the given scene node. This does not 
		/// copy this scene node's parent or child scene nodes.
		/// </summary>
		/// <param name="sourceNode">
		/// <paramref name="sourceNode"/> specifies the source node to copy from.
		/// </param>
		/// <param name="cloneMaterials">
		/// Specify <c>true</c> to clone materials of the source instance.
		/// </param>
		/// <param name="cloneTextures">
		/// Specify <c>true</c> to clone textures of the source instance.
		/// </param>
		/// <remarks>
		/// No other values are copied. Use this method instead of <see cref="Clone()"/> 
		/// to provide a factory to the target object.
		/// </remarks>
		virtual public void CopyFrom(ISceneNode sourceNode, bool cloneMaterials, bool cloneTextures) {

			// validate
			if(sourceNode == null) {
				throw new BaseArgumentNullException(LN.L(241289)/*"This instance is NULL."*/);
			}

			// copy name
			this.Name = sourceNode.Name;

			// break links
			parent = null;

			// destroy childnodes, because the current instance is being reseted.
			for(int i = 0;i < childNodes.Count;i++) {
				// Each slot is set to null before disposal, so anything reached through this node
				// during the dispose call sees no child there.
				ISceneNode v = childNodes[i];
				childNodes[i] = null;
				SceneManager.DisposeSceneNode(v);
			}
			childNodes.Clear();

			// clone child nodes
			for(int i = 0;i < sourceNode.ChildCount;i++) {

				ISceneNode sourceChildNode = sourceNode.GetChild(i);
				if(sourceChildNode != null) {

					sourceChildNode = sourceChildNode.Clone(cloneMaterials, cloneTextures);
					// Setting Parent on the clone adds it to this node's child list.
					sourceChildNode.Parent = this;

				}

			}

			// common values
			visible						= sourceNode.Visible;
			worldTransformDirty			= true;
			worldBoundsDirty			= true;

			// This test is always true because the flag is set just above, so the cached bounds
			// are always dropped.
			if(worldBoundsDirty) {
				this.cachedWorldBounds = null;
			}

			localTransform.CopyValuesFrom(sourceNode.LocalTransform);
			textureTransform.CopyValuesFrom(sourceNode.TextureTransform);
			
			isInternal					= sourceNode.IsInternal;
			selected					= sourceNode.Selected;
			moveable					= sourceNode.Moveable;
			selectable					= sourceNode.Selectable;
			defaultZ					= sourceNode.DefaultZ;

			// dup snap points
			if (snapPoints != null) {
				snapPoints.Clear();
			}
			// Reading SnapPoints on the source creates an empty list on it if it had none.
			foreach(Vector3 x in sourceNode.SnapPoints) { // reference to source list here
				Vector3 v	= x;

				if(snapPoints == null) {
					snapPoints = new Vector3List();
				}

				int i = snapPoints.Add(v.Clone() as Vector3);

			}
			snapSource					= sourceNode.SnapSource;
			snapTarget					= sourceNode.SnapTarget;
			// HasGhost and GhostOffset include inherited parent state, so a clone of a child of a
			// ghost becomes a ghost itself.
			ghost						= sourceNode.HasGhost;
			ghostOffset					= (sourceNode.GhostOffset.Clone() as Vector3);

			// NonVisualChunks never returns null, so this copy always runs; it also assumes the
			// source keeps its chunks in a FileChunkList.
			if (sourceNode.NonVisualChunks != null) {
				nonVisualChunks = (sourceNode.NonVisualChunks as FileChunkList).Copy();
			} else {
				nonVisualChunks = null;
			}

		}

		/// <summary>
		/// Copies all values of this instance to the target node.
		/// </summary>
		/// <param name="targetNode">The target node to copy to.</param>
		/// <param name="cloneMaterials">
		/// Specify <c>true</c> to clone materials of the source instance.
		/// </param>
		/// <param name="cloneTextures">
		/// Specify <c>true</c> to clone textures of the source instance.
		/// </param>
		/// <remarks>
		/// This method copies all values from this instance to <paramref name="targetNode"/>.
		/// It does not copy this node's parent node and any child node. To copy the whole hierarchy
		/// use <see cref="ISceneNode.Clone(bool, bool)"/>.
		/// </remarks>
		virtual public void CopyTo(ISceneNode targetNode, bool cloneMaterials, bool cloneTextures) {

			// validate
			if(targetNode == null) {
				throw new BaseArgumentNullException(LN.L(241569)/*"targetNode is NULL."*/);
			}

			// let our copy routine do the work
			targetNode.CopyFrom(this, cloneMaterials, cloneTextures);

		}

		/// <summary>
		/// Gets a child node.
		/// </summary>
		/// <param name="index">This argument specifies the index to a node.</param>
		/// <returns>Returns the node at index <paramref name="index"/>.</returns>
		virtual public ISceneNode GetChild(int index) {

			// validate
			if(index < 0 || index >= childNodes.Count) {
				throw new BaseArgumentOutOfRangeException(LN.L(241590)/*"index is out of range."*/);
			}

			return childNodes[index];

		}

		/// <summary>
		/// Adds a child node to this node. 
		/// </summary>
		/// <param name="node">This argument specifies the node to add.</param>
		/// <returns>This method returns the position in this node's children list.
		///          The index number is zero based and not to be confused with the unique node ID.
		/// </returns>
		virtual public int AddChild(ISceneNode node) {

			int r;

			// validate
			if(node == null) {
				throw new BaseArgumentNullException(LN.L(241601)/*"Node is NULL."*/);
			}

			// already child of us?
			r = FindChild(node);
			if(r >= 0) {
				return r;
			}

			// add it
			r = childNodes.Add(node);

			// say the child who's his new Mom...
			node.Parent = this;

			// invalidate bounds to give them a chance to grow
			InvalidateBounds(true);

			// back from the outer space...
			return r;

		}

		/// <summary>
		/// Removes the child node given with the argument (if possible).
		/// </summary>
		/// <param name="node">This argument specifies the node to remove.</param>
		virtual public void RemoveChild(ISceneNode node) {

			int		r;			// location of node in childNodes

			// validate
			if(node == null) {
				throw new BaseArgumentNullException(LN.L(241601)/*"Node is NULL."*/);
			}

			// not in list: nothing to do
			r = FindChild(node);
			if(r < 0) {
				return;
			}

			// remove it from our list
			childNodes.RemoveAt(r);

			// say the child very carefully:
			// "you can live after losing any Mom..."
			node.Parent = null;

			// invalidate my bounding box to shrink it is appropiate
			InvalidateBounds(true);

		}

		/// <summary>
		/// Removes all children from this node.
		/// </summary>
		virtual public void RemoveChildren() {

			for(int i = 0;i < childNodes.Count;i++) {
				ISceneNode node = childNodes[i];
				childNodes[i] = null;
				if(node != null) {
					node.Parent = null;
					// Each grandchild is detached as well, so the whole subtree is broken into
					// loose nodes.
					node.RemoveChildren();
				}
			}

			childNodes.Clear();

			// let the scene graphs know that we have changed
			foreach (ISceneGraph sg in SceneManager.SceneGraphs) {
				// Removing and adding the root again makes each scene graph that holds it refresh
				// its view of the changed tree.
				if(sg.Objects.IndexOf(Root) >= 0) {
					sg.RemoveObject(Root);
					sg.AddObject(Root);
				}
			}

		}

		/// <summary>
		/// Returns the index of the node in the child nodes list.
		/// </summary>
		/// <param name="node">This argument specifies the node to search for.</param>
		/// <returns>Index of node if found, -1 if not found.</returns>
		/// <remarks>
		/// <c>FindChild</c> can be used to determine if a particular node 
		/// is in use by a scene visu.
		/// It is basically the inverse version of the
		/// <see cref="GetChild">scene node access by index</see> routine.
		/// </remarks>
		virtual public int FindChild(ISceneNode node) {

			// validate
			if(node == null) {
				throw new BaseArgumentNullException(LN.L(241601)/*"Node is NULL."*/);
			}

			return childNodes.IndexOf(node);

		}

		/// <summary>
		/// This function may be used for rendering the scene node.
		/// </summary>
		/// <remarks>
		/// <para>This method will be used by renderers to render this node. 
		/// You may overwrite this method to add support for your own rendering extensions.
		/// <em>Please note</em> that you <b>must</b> call the re-implemented method 
		/// <b>after</b> any own rendering is done.</para>
		/// </remarks>
		virtual public void Render(IRenderer target) {

			// if we are not visible we won't be rendered
			if(!visible) {
				return;
			}

			// cull this node. we can just cull us for performance
			// reasons because cull will propagate to all nodes which are behind 
			// this node.
			if(target.CullMe(this)) {
				return;
			}

			// load transform
			Transform3D t = this.LocalTransform;
			if(t != null) {
				target.PushTransform();
				target.SetTransform(t);
			}

			// if we are drawable...
			if(Drawable || Selected || HasSnapPoints || HasLines3D) {
				target.RenderMe(this);
			}

			// call our children and wait until they are rendered
			if(childNodes.Count > 0) {

				// render children of this node:
				for(int i = 0;i < childNodes.Count;i++) {

					// render this child
					if(childNodes[i] != null) {
						childNodes[i].Render(target);
					}

				}

			}

			// remove transformation
			if(t != null) {
				target.PopTransform();
			}

		}

		/// <summary>
		/// Writes all node specific image data out to the specified stream.
		/// </summary>
		/// <remarks>
		///   <para>
		///   The given stream must be writable. It may represent the stream which is given as
		///   argument to the scene manager function SceneManager.SaveToStream().
		///   </para>
		/// </remarks>
		/// <param name="inStream">The stream to write to</param>
		/// <returns>0 if an error occurred, the number of written bytes otherwise.</returns>
		virtual public int WriteChunk(System.IO.Stream inStream) {

			BinaryWriter writer				= new BinaryWriter(inStream);
			// store starting position to be able to return to it

			long startPos					= inStream.Position;
			try {
				Matrix4 m = this.textureTransform.Matrix;
				// The chunk holds exactly 16 doubles, 128 bytes; ReadChunk reads them back in the
				// same element order.
				for(int i = 0;i < 16;i++) {
					writer.Write(m[i]);
				}
			}
			catch {

				// On failure the stream position is moved back so that the caller can skip this
				// chunk. Bytes that were already written are not removed.
				inStream.Position = startPos;
				return 0;

			}

			// return number of written bytes
			return(int)(inStream.Position - startPos);

		}

		/// <summary>
		/// Reads all node specific image data in from the specified stream.
		/// </summary>
		/// <param name="inStream">The stream to read from</param>
		/// <param name="length">The number of bytes available for this chunk</param>
		/// <remarks>
		///   <para>
		///   The given stream must be readable. It may represent the stream which is given as
		///   argument to the scene manager function SceneManager.LoadFromStream().
		///   </para>
		/// </remarks>
		/// <returns>
		///   Returns true if no error occurred while reading the data. 
		///   Returns false if the Stream doesn't contain enough data.
		/// </returns>
		bool ISceneNode.ReadChunk(Stream inStream, int length) {

			BinaryReader reader				= new BinaryReader(inStream);

			// A length of zero or less counts as an empty chunk and succeeds. The texture
			// transform is left unchanged, and any positive length reads all 16 values.
			if(length > 0) {

				try {

					// m[i,j] = right/up/front/N-reg / x-modal / y-modal / z-modal / origin 
					Matrix4 m = new Matrix4();
					for(int i = 0;i < 16;i++) {
						m[i] = reader.ReadDouble();
					}
					textureTransform.Matrix = m;

				}
				catch {
					return false;
				}

			}

			return true;

		}

		/// <summary>
		/// Returns true if the ray collides with the object
		/// in local space.
		/// </summary>
		/// <param name="r">This argument specifies the ray.</param>
		/// <remarks>
		/// Intersection point and distance can be retrieved using the 
		/// RayLength and RayOrigin member functions.
		/// </remarks>
		virtual public bool IntersectsRay(Ray r) {

			// invisible nodes are never hit
			if (!Visible) {
				return false;
			}

			if (worldBoundsDirty) {
				updateWorldBounds();
			}

			// roughly check sphere
			if(cachedWorldBounds == null || !cachedWorldBounds.IntersectsRay(r)) {
				return false;
			}

			IDisplayList d;

			// check children first
			for (int i = 0; i < childNodes.Count; i++) {
				// Children are tested without null checks, unlike the other loops over children.
				if (childNodes[i].IntersectsRay(r)) {
					return true;
				}
			}

			// check ourselfes
			if ((d = this.DisplayList) != null) {

				// The ray is mapped into local space with the inverse of the cached world
				// transform. This is correct only if that cache is current; this method refreshes
				// the bounds but never the transform, so the caller must have read WorldTransform
				// or WorldBounds since the last change.
				Ray r2 = r * this.cachedWorldTransform.InverseMatrix;

				if (d.Intersects(r2)) {
					return true;
				}

			}

			return false;

		}

		/// <summary>
		/// Returns true if the ray intersects the object in world space.
		/// </summary>
		/// <param name="r">This argument specifies the ray.</param>
		/// <param name="node">Recieves the colliding node.</param>
		/// <param name="pos">Recieves the collision position.</param>
		/// <param name="nrm">Recieves the collision normal.</param>
		/// <param name="tex">Recieves the collision texture coordinate.</param>
		/// <param name="face">Recieves the collision face in the triangulated mesh.</param>
		/// <remarks>
		/// Intersection point and distance can be retrieved using the 
		/// RayLength and RayOrigin member functions.
		/// </remarks>
		virtual public bool GetRayIntersection(Ray r, ref ISceneNode node, 
				Brivelin.CyMath.Vector3 pos, 
				Brivelin.CyMath.Vector3 nrm,
				Brivelin.CyMath.Vector2 tex, out int face) {

			bool result = false;

			face = -1;

			// invisible nodes are never hit
			if (!Visible) {
				return false;
			}

			if (this.worldBoundsDirty) {
				this.updateWorldBounds();
			}

			// roughly check sphere
			if (this.cachedWorldBounds == null || !this.cachedWorldBounds.IntersectsRay(r)) {
				return false;
			}

			// check children first
			for (int i = 0; i < childNodes.Count; i++) {

				Ray r2 = new Ray(r);
				ISceneNode n3 = null;
				Brivelin.CyMath.Vector3 p3 = new Brivelin.CyMath.Vector3();
				int face2 = -1;

				// Each child gets a copy of the ray, so a miss cannot shorten r. A hit is taken
				// only if it is no farther than the best so far, and r.length then becomes the new
				// limit for later children and for this node's own geometry.
				if (childNodes[i].GetRayIntersection(r2, ref n3, p3, nrm, tex, out face2) && 
					n3 != null && r2.length <= r.length) {

					// save result
					r.length	= r2.length;
					node		= n3;
					pos.CopyValuesFrom(p3);
					result		= true;
					face		= face2;

				}

			}

			IDisplayList d;

			// check ourselfes
			if ((d = this.DisplayList) != null) {

				// The ray goes into local space, and the hit point p2 comes back to world space,
				// so the distance is compared in the same space as r.length.
				Ray r2 = r * this.cachedWorldTransform.InverseMatrix;
				Brivelin.CyMath.Vector3 p2 = new Vector3();
				int face2 = -1;

				if (d.Intersection(r2, p2, nrm, tex, out face2)) {

					// transform point into world
					p2.Transform(this.cachedWorldTransform.Matrix);

					// is this node's hit closer to the camera?
					double l = p2.GetDistanceTo(r.origin);

					// r.length holds the nearest hit so far, from a child or from the caller's
					// start value. This node's own hit replaces it only if it is strictly closer.
					if (l < r.length) {
						
						// save result
						if (pos != null) {
							pos.CopyValuesFrom(p2);
						}
						
						if (nrm != null) {
							// nrm is shared with the child calls and with the display list test,
							// so it holds whatever the last successful Intersection call wrote,
							// even when that hit was later dropped as farther away.
							nrm.TransformNormal(this.cachedWorldTransform.InverseMatrix);
						}

						result		= true;
						node		= this;
						face		= face2;
						r.length	= l;
					
					}

				}

			}

			return result;

		}

		/// <summary>
		/// Returns border information for a given triangle.
		/// </summary>
		/// <param name="face">This argument specifies the face number to check.</param>
		/// <param name="aSharp">Recieves the sharpness of border A.</param>
		/// <param name="bSharp">Recieves the sharpness of border B.</param>
		/// <param name="cSharp">Recieves the sharpness of border C.</param>
		/// <remarks>Whether a border is sharp or not, shading techinques may use 
		/// this information to adapt adjacent triangles.</remarks>
		virtual public void GetFaceBorderInfo(int face, out bool aSharp, out bool bSharp, out bool cSharp) {

			// currently not supported
			aSharp = bSharp = cSharp = true;

			throw new BaseNotImplementedException(LN.L(241610)/*"Not supported."*/);

		}

		/// <summary>
		/// Performs a hard displace of all vertices in this geometry.
		/// </summary>
		/// <param name="trans">This argument specifies the translation vector.</param>
		virtual public void HardTranslate(Vector3 trans) {

			// vertices
            IDisplayList d = DisplayList;
			if (d != null) {

				// rebuild local bounds
				this.LocalBounds.Reset();
                Vertex vx;

                for (int i = 0; i < d.VertexCount; i++) {

                    vx = d.Vertices.GetItem(i);

                    vx.x += trans.x;
                    vx.y += trans.y;
                    vx.z += trans.z;

                    d.Vertices.PutItem(i, ref vx);

					this.LocalBounds.AddPoint(vx.x, vx.y, vx.z);

                }

			}

			// lights
			if (this is ILightNode) {

				// translate position
				if (((ILightNode)this).HasPosition) {
					((ILightNode)this).Position.Translate(trans);
				}

				// no need to adjust direction here, a translation does not change it

			}

			// children
			for(int i = 0;i < childNodes.Count;i++) {
				if(childNodes[i] != null) {
					childNodes[i].HardTranslate(trans);
				}
			}

			// clear my own cache
			InvalidateBounds(true);

		}

		/// <summary>
		/// Performs a hard transform of all vertices in this geometry.
		/// </summary>
		virtual public void ApplyTransformToGeometry() {

			// get vertex array
            IDisplayList d = DisplayList;
			if(d != null) {

				// precalc
				LocalBounds.Reset();
                Transform3D trans = this.WorldTransform;
				Matrix4 tex = this.TextureTransform.Matrix;

                for (int i = 0; i < d.VertexCount; i++) {

                    Vertex vx;
                    vx = d.Vertices.GetItem(i);

					vx.Transform(trans, tex);

					d.Vertices.PutItem(i, ref vx);
					this.LocalBounds.AddPoint(vx.x, vx.y, vx.z);

                }

			}

			// lights
			if (this is ILightNode) {

				Matrix4 m1 = WorldTransform.Matrix;
				Matrix4 m2 = new Matrix4(m1);
				// The translation row is cleared and the inverse transposed, so directions are
				// transformed by the normal matrix: rotation and scale only, with no offset.
				m2[3,0] = m2[3,1] = m2[3,2] = 0.0;
				m2 = m2.Inverse();

				Matrix4 m2t = m2.Transposed();

				if (((ILightNode)this).HasPosition) {
					((ILightNode)this).Position.Transform(m1);
				}

				if (((ILightNode)this).HasDirection) {
					
					((ILightNode)this).Direction.Transform(m2t);

					// Direction is normalized again because a scaling matrix changes its length.
					double l = ((ILightNode)this).Direction.Normalize();

				}

			}

			// children
			for(int i = 0;i < childNodes.Count;i++) {
				if(childNodes[i] != null) {
					childNodes[i].ApplyTransformToGeometry();
				}
			}

			// reset state of all manipulators
			this.transformControl.Reset();
			// The transforms are reset only after the vertices and children are baked, because the
			// children read this node's WorldTransform through their parent chain while they bake.
			this.textureTransform.Reset();
			this.cachedWorldTransform.Reset();
			this.localTransform.Reset();

			// after performing this magic, invalidate all bounds...
			InvalidateBounds(true);

		}

		/// <summary>
		/// This method adds all materials used by this node or it's children to mats.
		/// </summary>
		/// <param name="mats">Recieves the material set from this node.</param>
		virtual public void ExtractMaterials(IMaterialList mats) {

			// emit our material
            IDisplayList d = DisplayList;
			if (d != null && d.Material != null) {
                int j= mats.Add(d.Material);
			}

			for(int i = 0;i < ChildCount;i++) {

				ISceneNode sn = GetChild(i);
				if(sn != null) {
					sn.ExtractMaterials(mats);
				}

			}
		}

		/// <summary>
		/// This method reassigns materials on this node and child nodes to mats, 
		/// starting with index curID.
		/// </summary>
		/// <param name="mats">Contains the material set.</param>
		/// <param name="curID">Specifies the current material list index.</param>
		virtual public void ReassignMaterials(IMaterialList mats, ref int curID) {

			// emit our material
            IDisplayList d = DisplayList;
			if (d != null && d.Material != null) {
                // Materials are replaced in the same depth-first order that CountMaterials counts
                // them, so curID moves one step for each node with a material.
                d.Material = mats[curID++];
            }

			for(int i = 0;i < ChildCount;i++) {

				ISceneNode sn = GetChild(i);
				if(sn != null) {
					sn.ReassignMaterials(mats, ref curID);
				}

			}
		}

		/// <summary>
		/// Reassigns materials on this node and child nodes to mats.
		/// Requires that mats contains at least 
		/// enough materials (eVisu<sup>3</sup>: CountMaterials()).
		/// </summary>
		/// <param name="mats">Contains the material set.</param>
		virtual public void ReassignMaterials(IMaterialList mats) {
			// Too short a list changes nothing, instead of assigning only some of the nodes.
			if(mats == null || mats.Count < CountMaterials()) {
				return;
			}
			int q = 0;
			ReassignMaterials(mats, ref q);
		}
		
		/// <summary>
		/// Returns the number of materials required by this node and its children nodes.
		/// </summary>
		/// <returns>The number of materials required by this node and its children nodes.</returns>
		virtual public int CountMaterials() {
			int r = 0;
			// emit our material
            IDisplayList d = DisplayList;
			if (d != null && d.Material != null) {
				r++;
			}
			for(int i = 0;i < ChildCount;i++) {
				ISceneNode sn = GetChild(i);
				if(sn != null) {
					r += sn.CountMaterials();
				}
			}
			return r;
		}

		private void collectMaterials(ISceneNode node, MaterialList mats, SceneNodeList pnts) {
			if(node == null) {
				return;
			}
			if (node.Material != null) {
				int k = mats.Add(node.Material);
                int j = pnts.Add(node);
			}
			for(int i = 0;i < node.ChildCount;i++) {
				collectMaterials(node.GetChild(i), mats, pnts);
			}
		}

		/// <summary>
		/// Welds materials, which are equal on this node and 
		/// children recursively to on.
		/// </summary>
		virtual public void WeldMaterials() {
			MaterialList r					= new MaterialList();
			SceneNodeList l					= new SceneNodeList();
			collectMaterials(this, r, l);
			MaterialList t					= new MaterialList(r.Count);
			for(int i = 0;i < r.Count;i++) {
				t.Add(null);
			}
			MaterialList u					= new MaterialList();
			for(int i = 0;i < r.Count;i++) {
				IMaterial s					= r[i];
				IMaterial b					= null;
				// A material already kept is reused by reference. Otherwise the first kept
				// material that is IsEqualTo it takes its place, so t maps each collected index to
				// its kept representative.
				if(u.IndexOf(s) >= 0) {
					b = s;
				}
				else {
					foreach(IMaterial a in u) {
						if(s.IsEqualTo(a)) {
							b = a;
							break;
						}
					}
					if(b == null) {
						int c				= u.Add(s);
						b = s;
					}
				}
				t[i] = b;
			}
			foreach(ISceneNode e in l) {
				// IndexOf gives the first equal entry in r, so a node sharing a material reference
				// with others is mapped through that first entry.
				int d						= r.IndexOf(e.Material);
				if(d >= 0) {
					e.Material = t[d];
				}
			}
			foreach(IMaterial s in r) {
				if(u.IndexOf(s) < 0) {
					// Each material dropped in favour of an equal one loses one reference. A
					// dropped material shared by several nodes appears in r once per node, so its
					// count goes down once per use.
					s.ReferenceCount--;
				}
			}
		}

		private void collectNodes(ISceneNode node, SceneNodeList pnts) {
			if(node == null) {
				return;
			}
			pnts.Add(node);
			for(int i = 0;i < node.ChildCount;i++) {
				collectNodes(node.GetChild(i), pnts);
			}
		}

		/// <summary>
		/// Welds geometry on this node and child objects, if possible.
		/// The resulting scene hierarchy is somewhat optimized for traversal.
		/// </summary>
		virtual public void WeldGeometry() {

			// find all nodes
			SceneNodeList r			= new SceneNodeList();
			SceneNodeList t			= new SceneNodeList();
			collectNodes(this, r);
			// The node itself is removed so that the rebuilt flat child list under it never
			// contains the node.
			r.Remove(this);

			// no children
			this.childNodes.Clear();

			// build tree...
			foreach (ISceneNode n in r) {

				n.Parent = null;

				if (n is IGroupNode) {

					// groups are disposed
					int c = t.Add(n);

				}
				else {

					if (n.Material == null) {
						// attach nodes without material directly
						n.Parent = this;
					}
					else {

						// find a node with the same material
						bool merged = false;

						// find node
						for(int i = 0;i < this.childNodes.Count;i++) {

							// Only nodes already attached during this pass are searched, and they
							// are matched by material reference, not by material equality.
							if (childNodes[i].Material == n.Material && 
								childNodes[i] is IGeometryNode) {

								// merge geometry

								if(n.DisplayList != null) {
									(childNodes[i] as IGeometryNode).AddDisplayList(n.DisplayList);
									merged = true;

									// mark node for disposal
									int unused = t.Add(n);
									break;
								}

							}

						}

						if (!merged) {
							n.Parent = this;
						}
					}
				}
			}

			// dispose unused nodes
			foreach (ISceneNode n in t) {
				// Groups and merged nodes are disposed only after the loop, so the list being
				// walked is not changed while the loop runs.
				SceneManager.DisposeSceneNode(n);
			}

		}

		/// <summary>
		/// Reverts orientation of all child geometry.
		/// </summary>
		virtual public void RevertFaces() {
			RevertFaces(true);
		}

		/// <summary>
		/// Reverts orientation of all child geometry.
		/// </summary>
		/// <param name="revertNormals">
		/// Defines whether normals should be reverted or not.
		/// </param>
		virtual public void RevertFaces(bool revertNormals) {

			// revert primitive mesh, if any
			IDisplayList d1 = DisplayList;
			if (d1 != null) {

				// FaceCount * 3 is the length of the flat index list. Swapping the first and third
				// index of each triangle reverses its winding; for example (0,1,2) becomes
				// (2,1,0).
				for (int i = 0; i < d1.FaceCount * 3; i += 3) {

					int tempA = d1.Faces[i];
					int tempB = d1.Faces[i + 1];
					int tempC = d1.Faces[i + 2];

					d1.Faces[i] = tempC;
					d1.Faces[i + 1] = tempB;
					d1.Faces[i + 2] = tempA;

				}

				for (int i = 0; i < d1.FaceCount; i++) {
					d1.FaceNormals[i].Invert();
				}

				// reverse vertex normals, if needed
				if (revertNormals) {

					VertexArray d2 = d1.Vertices;

					for (int i = 0; i < d2.Count; i++) {
						Vertex vx = d2.GetItem(i);
						vx.nx = -vx.nx;
						vx.ny = -vx.ny;
						vx.nz = -vx.nz;
						d2.PutItem(i, ref vx);
					}

				}

			}

			// revert child objects
			for(int i = 0;i < ChildCount;i++) {

				ISceneNode node = GetChild(i);
				if(node != null) {
					node.RevertFaces(revertNormals);
				}

			}

		}

		/// <summary>
		/// Extracts the snap points of this node.
		/// </summary>
		/// <param name="points">This argument contains all points which were found.</param>
		/// <param name="transformed">Apply's object's local transform to the output points.</param>
		virtual public void ExtractSnapPoints(Brivelin.CyMath.Collections.IVector3List points, bool transformed) {

            Vector3 v;

			if (HasSnapPoints) {

				if (transformed) {
					
					// apply transform

					Transform3D t = WorldTransform;

					foreach (Vector3 p in SnapPoints) {
						v = p;
						// Inside this branch transformed is always true, so each point is
						// transformed by the world matrix.
						points.Add((transformed ? v.Transformed(t.Matrix) : (Vector3)v));
					}

				}
				else {
					// unmodified
					foreach(Vector3 p in SnapPoints) {
						v = p;
						points.Add(v);
					}
				}

			}

			for(int i = 0;i < ChildCount;i++) {
				ISceneNode node = GetChild(i);
				if(node != null) {
					node.ExtractSnapPoints(points, transformed);
				}
			}

		}

		/// <summary>
		/// Recalculates vertex normals of all child objects which contain geometry. 
		/// </summary>
		/// <remarks>
		/// If your geometry contains sharp corners you may want to split your 
		/// vertices first using <see cref="SplitCornerVertices"/>.
		/// </remarks>
		virtual public void RecalcNormals() {

			// calc normals
			IDisplayList d = DisplayList;
			if (d != null) {

				VertexArray a = new VertexArray();

				// calc vertex normals
				
				// clear all normal vectors first
				for (int i = 0; i < d.VertexCount; i++) {

					Vertex vx = d.Vertices.GetItem(i);

					vx.nx = 0.0;
					vx.ny = 0.0;
					vx.nz = 0.0;

					vx.u = 0.0;
					vx.v = 0.0;

					int unused = a.Add(ref vx);
				}

				// Sorting and removing duplicates leaves one entry per distinct position. Vertices
				// at the same place then share one summed normal; NearestVertex finds that entry
				// by position.
				a.Sort();
				a.UniqueSorted();

				int[] faceVertexIdx = new int[3];
				faceVertexIdx[0] = faceVertexIdx[1] = faceVertexIdx[2] = 0;
				Vector3 vectorTemp = new Vector3();

				// propagate face normal data to vertex normals
				for (int i = 0; i < d.FaceCount; i++) {

					// get indices associated with current face
					d.GetFace(i, ref faceVertexIdx[0], ref faceVertexIdx[1], ref faceVertexIdx[2]);

					// get face normal for this face
					Vector3 faceNormalTemp = d.FaceNormals[i];

					// update each vertex normals, belonging to the current face
					for (int j = 0; j < 3; j++) {

						// get vertext A,B and C
						d.GetVertex(faceVertexIdx[j], vectorTemp);

						// find that vertex normal
						int vnIndex = a.NearestVertex(vectorTemp);

						if (vnIndex >= 0) {

							Vertex vx = a.GetItem(vnIndex);

							vx.nx += faceNormalTemp.x;
							vx.ny += faceNormalTemp.y;
							vx.nz += faceNormalTemp.z;

							a.PutItem(vnIndex, ref vx);

						}

					}

				}

				// normalize result
				for (int i = 0; i < a.Count; i++) {

					Vertex vx = a.GetItem(i);

					double dx = Math.Sqrt(vx.nx * vx.nx + vx.ny * vx.ny + vx.nz * vx.nz);
					// A zero sum, for example from faces that cancel out or a vertex used by no
					// face, is left as a zero normal rather than divided by zero.
					if (dx > double.Epsilon) {
						vx.nx /= dx;
						vx.ny /= dx;
						vx.nz /= dx;
					}

					a.PutItem(i, ref vx);
				
				}

				// copy to geometry and propagate UV data

				Vector2 vectorTemp2 = new Vector2();

				// propagate face normal data to vertex normals
				for (int i = 0; i < d.FaceCount; i++) {

					// get indices associated with current face
					d.GetFace(i, ref faceVertexIdx[0], ref faceVertexIdx[1], ref faceVertexIdx[2]);

					// update each vertex normals, belonging to the current face
					for (int j = 0; j < 3; j++) {

						// get vertext A,B and C
						d.GetVertex(faceVertexIdx[j], vectorTemp);

						// find that vertex normal
						int vnIndex		= a.NearestVertex(vectorTemp);

						if (vnIndex >= 0) {

							Vertex vx = a.GetItem(vnIndex);

							// get UV for this face (actual vertex)
							d.GetTexcoord(faceVertexIdx[j], vectorTemp2);

							vx.u			= vectorTemp2.x;
							vx.v			= vectorTemp2.y;

							// The shared normal is written back together with this vertex's own
							// UV, because the shared entry had its u and v cleared to 0 when it
							// was collected.
							d.Vertices.PutItem(faceVertexIdx[j], ref vx);

						}

					}

				}

			}

			// foreach child
			for (int i = 0; i < ChildCount; i++) {
				ISceneNode child = GetChild(i);
				if (child != null) {
					child.RecalcNormals();
				}
			}
		}

		/// <summary>
		/// Recalculates texture coordinates of all children which contain 
		/// geometry; applies a 1:1 mapping to all vertices.
		/// </summary>
		/// <param name="mode">This argument defined the desired texture mode.</param>
		virtual public void RecalcTexcoords(TextureMode mode) {

			// cuboid textures
			IDisplayList d;

			if ((d = DisplayList) != null) {

				VertexArray arr = d.Vertices;

				if (mode == TextureMode.Cuboid) {

					for (int i = 0; i < arr.Count; i++) {

						Vertex vx = arr.GetItem(i);

						if (Math.Abs(vx.nx) > Math.Abs(vx.ny)) {

							if (Math.Abs(vx.nx) > Math.Abs(vx.nz)) {
								// x vectors mostly...
								vx.u = (vx.x < 0.0 ? -vx.y : vx.y);
								vx.v = vx.z;
								arr.PutItem(i, ref vx);
								continue;
							}

						}

						if (Math.Abs(vx.ny) > Math.Abs(vx.nz)) {
							// y vectors mostly
							vx.u = (vx.y < 0.0 ? -vx.x : vx.x);
							vx.v = vx.z;
						}
						else {
							// z vectors and unknown vertices
							vx.u = (vx.z < 0.0 ? -vx.x : vx.x);
							vx.v = (vx.z < 0.0 ? -vx.y : vx.y);
						}

						arr.PutItem(i, ref vx);
					}
				
				}
				else if (mode == TextureMode.Cylinder) {

					// SphereCenter is taken from LocalBounds, which is null in this base class;
					// this branch needs a subclass that supplies local bounds.
					Vector3 center	= LocalBounds.SphereCenter;
					Vector3 tmp		= new Vector3();

					for (int i = 0; i < arr.Count; i++) {

						Vertex vx = arr.GetItem(i);

						tmp.x = vx.x - center.x;
						tmp.y = vx.y - center.y;
						tmp.z = vx.z - center.z;

						tmp.Normalize();
		
						// Asin of a unit component lies in [-pi/2, pi/2], so u falls in [0,1]; for
						// example x = 1 gives 1.0 and x = 0 gives 0.5.
						vx.u = Math.Asin(tmp.x) / Math.PI + 0.5;
						// v is the raw local z value, not scaled to [0,1].
						vx.v = vx.z;

						arr.PutItem(i, ref vx);

					}

				}
				else if (mode == TextureMode.Sphere) {

					Vector3 center	= LocalBounds.SphereCenter;
					Vector3 tmp		= new Vector3();

					for (int i = 0; i < arr.Count; i++) {

						Vertex vx = arr.GetItem(i);

						tmp.x = vx.x - center.x;
						tmp.y = vx.y - center.y;
						tmp.z = vx.z - center.z;

						tmp.Normalize();
		
						vx.u = Math.Asin(tmp.x) / Math.PI + 0.5;
						vx.v = Math.Asin(tmp.z) / Math.PI + 0.5;

						arr.PutItem(i, ref vx);

					}

				}

			}

			// done from all directions
			for(int i = 0;i < ChildCount;i++) {
				ISceneNode node = GetChild(i);
				if(node != null) {
					node.RecalcTexcoords(mode);
				}
			}
		}

		/// <summary>
		/// Scales texture coordinates of this object and it's children.
		/// </summary>
		/// <param name="su">This argument specifies the U scale.</param>
		/// <param name="sv">This argument specifies the V scale.</param>
		virtual public void ScaleTexcoords(double su, double sv) {
			// cp for this node
			textureTransform.Scale(su, sv);
		}

		private void collectBounds(ISceneNode node, IBounds bnd) {

			// geometry nodes
			IDisplayList d;

			if((d = node.DisplayList) != null) {
				for(int i = 0;i < d.VertexCount;i++) {
                    Vertex vx = d.Vertices.GetItem(i);
					bnd.AddPoint(vx.x, vx.y, vx.z);
				}
			}

			// add children recursively
			for(int i = 0;i < node.ChildCount;i++) {
				if(node.GetChild(i) != null) {
					collectBounds(node.GetChild(i),bnd);
				}
			}
		}

		/// <summary>
		/// Centers geometry of this object and children that contain geometry.
		/// </summary>
		/// <remarks>
		/// If the geometry is already centered at the origin, no action takes place.
		/// </remarks>
		virtual public void HardCenterObject() {

			IBounds bnd = new BoundingBox();

			bnd.Reset();

			// check extents
			collectBounds(this, bnd);

			// move
			Vector3 trans = bnd.SphereCenter;

			// Geometry already centered within double.Epsilon is left as it is, which avoids an
			// empty pass over all vertices.
			if(trans.Length < double.Epsilon) {
				return;
			}

			// apply new extents
			HardTranslate(trans.Inverted());

		}

		/// <summary>
		/// Forcibly invalidates the cached world transform information.
		/// </summary>
		/// <param name="recurse"><c>recurse</c> optionally applies the state to all child objects.
		/// </param>
		virtual public void InvalidateTransform(bool recurse) {

			// reduce overhead
			if(worldTransformDirty) {
				// An early return while already dirty skips the children as well. This assumes
				// that children of a dirty node are dirty too, which holds when the transform is
				// invalidated with recurse set to true.
				return;
			}

			// update flag
			worldTransformDirty = true;

			// invalidate children first
			if(recurse) {
				for(int i = 0;i < childNodes.Count;i++) {
					if(childNodes[i] != null) {
						childNodes[i].InvalidateTransform(true);
					}
				}
			}

			// if the transform changes, the bounds must change too
			InvalidateBounds(true);

		}

		/// <summary>
		/// Forcibly invalidates the cached world bounding box to cause a fresh calculation when 
		/// the object's World Bounds is next requested.
		/// </summary>
		/// <param name="recurse"><c>recurse</c> optionally applies the invalidation to 
		/// all child objects.
		/// </param>
		virtual public void InvalidateBounds(bool recurse) {

			// reduce overhead
			if(worldBoundsDirty) {
				// An early return while already dirty also stops the walk up to the parent and the
				// BoundsChanged event. This relies on every dirty node having dirty ancestors,
				// which holds as long as invalidation always goes through this method with recurse
				// set to true.
				return;
			}

			// update flag
			worldBoundsDirty = true;

			// invalidate our parents first
			if(parent != null && recurse) {
				// Bounds are invalidated upward, because a parent's world bounds contain its
				// children's. Transform invalidation goes downward instead.
				parent.InvalidateBounds(true);
			}

			// let object adopt
			if(BoundsChanged != null) {
				BoundsChanged(this, new EventArgs());
			}

		}

		/// <summary>
		/// Copies all lightsources to outLights if found.
		/// </summary>
		/// <param name="outLights">Receives the light nodes that were found.</param>
		virtual public void ExtractLights(ISceneNodeList outLights) {

			if (outLights == null) {
				throw new BaseArgumentNullException(LN.L(241681));
			}

			// it's me!
			if(this is ILightNode) {
				outLights.Add(this);
			}

			// look for children
			foreach(ISceneNode node in this.childNodes) {
				if(node != null) {
					node.ExtractLights(outLights);
				}
			}

		}

		/// <summary>
		/// Returns the world position of this node.
		/// </summary>
		/// <returns>A new vector containing the world position of this scene node.</returns>
		/// <remarks>The default implementation uses the World Bounds to return
		///          a point. You may override this method to return a specific
		///          visual representation.</remarks>
		virtual public Vector3 GetWorldPosition() {
			return WorldBounds.SphereCenter;
		}

		/// <summary>
		/// Returns the world position of this node.
		/// </summary>
		/// <param name="x">Argument that receives the x coordinate.</param>
		/// <param name="y">Argument that receives the y coordinate.</param>
		/// <param name="z">Argument that receives the z coordinate.</param>
		/// <remarks>The default implementation returns the position vector.</remarks>
		virtual public void GetWorldPosition2(out double x, out double y, out double z) {
			Vector3 t = GetWorldPosition();
			x = t.x;
			y = t.y;
			z = t.z;
		}

		/// <summary>
		/// Returns the world extends of this node.
		/// </summary>
		/// <returns>A vector contaning x, y and z extends.</returns>
		/// <remarks>By default this method returns the size of the world bounding box, 
		///          but may be overridden by implementations to return
		///          specific values.</remarks>
		virtual public Vector3 GetWorldExtends() {
			IBounds box = WorldBounds;
			return (box.BoxMax - box.BoxMin);
		}

		/// <summary>
		/// Returns the world extends of this node.
		/// </summary>
		/// <param name="x">Argument that receives the x extend.</param>
		/// <param name="y">Argument that receives the y extend.</param>
		/// <param name="z">Argument that receives the z extend.</param>
		/// <remarks>By default this method returns the size of the world bounding box, 
		///          but may be overridden by implementations to return
		///          specific values.</remarks>
		virtual public void GetWorldExtends2(out double x, out double y, out double z) {
			Vector3 t = GetWorldExtends();
			x = t.x;
			y = t.y;
			z = t.z;
		}

		~SceneNode() {
			// The finalizer removes the localized name entry that the constructor added.
			Dictionary.RemoveEntries(this.nameGUID);
		}

		//--private helpers
           
		// called when local transform has changed
		void onLocalTransformChanged(Object s, EventArgs e) {

			InvalidateTransform(true);

		}

		/// <summary>
		/// Update transform cache, if possible
		/// </summary>
		private void updateWorldTransform() {

			// reduce overhead
			if (worldTransformDirty) {

				// we're a leaf
				Transform3D tmp = LocalTransform;
				if (tmp != null) {

					this.cachedWorldTransform.CopyValuesFrom(tmp);
					// Clearing Dirty on the local transform here marks it as consumed by the
					// cache. Nothing else in this class reads that flag.
					tmp.Dirty = false;

				}
				else {

					this.cachedWorldTransform.Reset();

				}

				// transform from parent?
				if (parent != null) {
					// The parent's WorldTransform may update itself recursively up to the root, so
					// a deep tree rebuilds its chain of caches on the first read after a change.
					this.cachedWorldTransform.Transform(parent.WorldTransform);
				}

				// The flag is cleared only after the parent product is applied, so an exception in
				// the parent chain leaves the cache dirty and it is rebuilt on the next read.
				worldTransformDirty = false;

			}

		}

		/// <summary>
		/// Recalculates world bounding box.
		/// </summary>
		private void updateWorldBounds() {

			// reduce overhead
			if (!worldBoundsDirty) {
				return;
			}

			IBounds bn = LocalBounds;

			// calc bounding sphere
			if(bn != null) {

				// The local bounds are cloned so that transforming them into world space does not
				// change the object LocalBounds returns.
				cachedWorldBounds = (IBounds) bn.Clone();
				cachedWorldBounds.Transform(cachedWorldTransform);

			}
			else if(cachedWorldBounds == null) {

				// With no local bounds, an empty box is created once and then reused through
				// Reset, so a node without geometry still has world bounds that its children can
				// grow.
				cachedWorldBounds = new BoundingBox();

			}
			else {
				cachedWorldBounds.Reset();
			}

			for(int i = 0;i < childNodes.Count;i++) {
				if(childNodes[i] != null) {
					// Child WorldBounds are fetched through the property, so each dirty child
					// rebuilds its own bounds first; the union is built bottom up.
					cachedWorldBounds.AddBounds(childNodes[i].WorldBounds);
				}
			}

			// no more dirty
			worldBoundsDirty = false;
		}
	}
}
