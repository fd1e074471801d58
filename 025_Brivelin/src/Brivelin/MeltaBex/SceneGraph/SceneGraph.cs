using System;
using Exception=System.Exception;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.SceneGraph;

namespace Brivelin.MeltaBex.SceneGraph
{
	/// <summary>
	/// A SceneGraph is a collection of objects and lights, which describes a 3D scene.
	/// </summary>
	/// <remarks>
	/// A SceneGraph is a collection of renderable objects and lights. Each renderable object
	/// is a tree of SceneNodes, whose root is accessible through the Objects property.<br></br>
	/// 
	/// The scene graph may be empty(no renderable object, and no light), but is guaranteed to 
	/// be always valid(even when empty).<br></br>
	/// 
	/// When renderable objects are added to or removed from the scene graph, the Objects property
	/// is updated. Similarly,  when lights are added or removed from the scene graph, the Lights
	/// property is updated.
	/// </remarks>
	internal class SceneGraph : ISceneGraph
	{
		//members
		private SceneNodeList m_Lights;
		private SceneNodeList m_Objects;
		private Measurement3DList m_Measures;
		private Text3DList	m_Texts;
		private ColoredLine3List m_Lines3D;
		private SceneNodeList m_SnapTargets;
		private DisplayListList m_DrawableObjects;
		private SceneNodeList m_ObjectsWithSnapPoints;
		private bool m_LockDispose = false;
		private bool m_BoundsNotUpdated = true;
		private IBounds m_WorldBounds = new BoundingBox();
		//constructors

		/// <summary>
		/// Allocates and initializes an SceneGraph.
		/// </summary>
		public SceneGraph()
		{
			this.m_Lights         = new SceneNodeList();
			this.m_Objects        = new SceneNodeList();
			this.m_DrawableObjects= new DisplayListList();
			this.m_Measures       = new Measurement3DList();
			this.m_Texts          = new Text3DList();
			this.m_Lines3D        = new ColoredLine3List();
			this.m_SnapTargets    = new SceneNodeList();
			this.m_ObjectsWithSnapPoints = new SceneNodeList();
		}
		
		/// <summary>
		/// Allocates and initializes a SceneGraph from a specified SceneGraph.
		/// </summary>
		/// <param name="graph">A SceneGraph object.</param>
		public SceneGraph(SceneGraph graph)
		{
			this.m_Lights          = new SceneNodeList();
			this.m_Objects         = new SceneNodeList();
			this.m_DrawableObjects = new DisplayListList();
			this.m_Measures        = new Measurement3DList();
			this.m_Texts           = new Text3DList();
			this.m_Lines3D         = new ColoredLine3List();
			this.m_SnapTargets     = new SceneNodeList();
			this.m_ObjectsWithSnapPoints = new SceneNodeList();
			this.CopyValuesFrom(graph);
		}

		//methods

		/// <summary>
		/// A collection of SceneNode containing the Lights contained in this SceneGraph.
		/// </summary>
		/// <value>
		/// Gets a list containing the Lights contained in this SceneGraph.
		/// </value>
		public ISceneNodeList Lights
		{
			get
			{
				return this.m_Lights;
			}
		}

		/// <summary>
		/// Gets a collection of SceneNode containing the Objects contained in this SceneGraph.
		/// </summary>
		/// <value>
		/// Gets a list containing the drawable Objects contained in this SceneGraph.
		/// </value>
		public ISceneNodeList Objects
		{
			get
			{
				return this.m_Objects;
			}
		}

		/// <summary>
		/// Gets a collection of DisplayList belonging to this SceneGraph.
		/// </summary>
		public IDisplayListList DrawableObjects
		{
			get
			{
				return this.m_DrawableObjects;
			}
		}

		/// <summary>
		/// Gets a collection of Measurement3D belonging to this SceneGraph.
		/// </summary>
		public IMeasurement3DList Measures
		{
			get
			{
				return this.m_Measures;
			}
		}

		/// <summary>
		/// Gets a collection of Text3D belonging to this SceneGraph.
		/// </summary>
		public IText3DList Texts
		{
			get
			{
				return this.m_Texts;
			}
		}

		/// <summary>
		/// Gets a collection of ColoredLine3 belonging to this SceneGraph.
		/// </summary>
		public IColoredLine3List Lines3D
		{
			get
			{
				return this.m_Lines3D;
			}
		}

		/// <summary>
		/// Gets a list containing the nodes of whose Point3Ds can be snapped to by the user.
		/// </summary>
		public ISceneNodeList SnapTargets
		{
			get
			{
				return this.m_SnapTargets;
			}
		}

		/// <summary>
		/// Gets a list containing all the nodes having at least one snap-able Point3D.
		/// </summary>
		/// <value>
		/// Gets a list containing all the nodes having at least one snap-able Point3D.
		/// </value>
		public ISceneNodeList ObjectsWithSnapPoints
		{
			get
			{
				return this.m_ObjectsWithSnapPoints;
			}
		}

		/// <summary>
		/// Gets or sets whether disposal of scene nodes is locked.
		/// </summary>
		public virtual bool LockDispose
		{
			get
			{
				return m_LockDispose;
			}
			set
			{
				m_LockDispose = value;
			}
		}

		private void Update()
		{
			if (!m_BoundsNotUpdated)
			{
				return;
			}

            m_WorldBounds.Reset();

            foreach (ISceneNode node in m_Objects)
            {
                if (node == null)
                {
                    continue;
                }
				if (node.WorldBounds == null)
				{
					continue;
				}

				m_WorldBounds.AddBounds(node.WorldBounds);
			}

			foreach (Measurement3D measure in m_Measures)
			{
				if (measure.Node1 != null)
				{
					CyMath.Vector3 p = measure.Position1.Transformed(measure.Node1.WorldTransform.Matrix);
					m_WorldBounds.AddPoint(p.x,p.y,p.z);
				}
				if (measure.Node2 != null)
				{
					CyMath.Vector3 p = measure.Position2.Transformed(measure.Node2.WorldTransform.Matrix);
					m_WorldBounds.AddPoint(p.x,p.y,p.z);
				}
			}

			m_BoundsNotUpdated = false;
		}

		/// <summary>
		/// Gets an IBounds object with the bounds, in the world coordinate system, of this 
		/// scene graph. 
		/// </summary>
		/// <value>
		/// Gets an IBounds object with the bounds, in the world coordinate system, of this 
		/// scene graph.
		/// </value>
		public IBounds WorldBounds
		{
			get 
			{
				if (m_BoundsNotUpdated)
				{
					Update();
				}
                return m_WorldBounds;
			}
		}

		/// <summary>
		/// Gets whether this SceneGraph is empty.
		/// </summary>
		public bool Empty
		{
			get
			{
				foreach (ISceneNode node in m_Objects)
				{
					if (node == null)
					{	
						continue;
					}
					if (!node.IsInternal)
					{
						return false;
					}
				}
				return true;
			}
		}

		/// <summary>
		/// Creates a copy of this SceneGraph.
		/// </summary>
		/// <returns>The copy of this SceneGraph.</returns>
		public virtual ISceneGraph Clone()
		{
			return new SceneGraph(this);
		}

		/// <summary>
		/// Sets the values of this SceneGraph from a specified SceneGraph.
		/// </summary>
		/// <param name="source">The SceneGraph from which to copy values.</param>
		public void CopyValuesFrom(ISceneGraph source)
		{	
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
			
			if (this == source)
			{
				return;
			}

			this.ClearScene();
			foreach (ISceneNode node in source.Objects)
			{
				this.AddObject(node);
			}	
		}

		/// <summary>
		/// Sets the values of the specified SceneGraph from this SceneGraph.
		/// </summary>
		/// <param name="destination">The SceneGraph to copy values to.</param>
		public virtual void CopyValuesTo(ISceneGraph destination)
		{	
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			
			if (this == destination)
			{
				return;
			}
            destination.ClearScene();            
			foreach (ISceneNode node in this.Objects)
			{
				destination.AddObject(node);
			}
		}

		private void GetAllLights(ISceneNode node, SceneNodeList list)
		{
			if (node == null)
			{
				return;
			}
			if (node is ILightNode)
			{
				int ai = list.Add(node);
			}
			if (!(node is ISceneNodeReference))
			{
				for (int i=0;i<node.ChildCount;++i)
				{			
					GetAllLights(node.GetChild(i),list);
				}
			}
		}
		private void GetAllMeasures(ISceneNode node, Measurement3DList list)
		{
			if (node == null)
			{
				return;
			}
			if (node.HasMeasures)
			{
				foreach (Measurement3D measure in node.Measures)
				{
					int ai = list.Add(measure);
				}
			}
			for (int i=0;i<node.ChildCount;++i)
			{			
				GetAllMeasures(node.GetChild(i),list);
			}
		}

		private void GetAllTexts(ISceneNode node, Text3DList list)
		{
			if (node == null)
			{
				return;
			}
			if (node.HasTexts)
			{
                foreach (Text3D text in node.Texts)
                {
                    list.Add(text);
                }
			}
			for (int i=0;i<node.ChildCount;++i)
			{			
				GetAllTexts(node.GetChild(i),list);
			}
		}

		private void GetAllLines3D(ISceneNode node, ColoredLine3List list)
		{
			if (node == null)
			{
				return;
			}
			if (node.HasLines3D)
			{
                foreach (ColoredLine3 l3 in node.Lines3D)
                {
                    l3.ParentNode = node;
                    list.Add(l3);
                }
			}
			for (int i=0;i<node.ChildCount;++i)
			{			
				GetAllLines3D(node.GetChild(i),list);
			}
		}

		
		private void GetAllDisplayLists(ISceneNode node, DisplayListList list)
		{
			if (node == null)
			{
				return;
			}
			if (node.DisplayList != null)
			{
				int ai = list.Add(node.DisplayList);
			}

			for (int i=0;i<node.ChildCount;++i)
			{			
				GetAllDisplayLists(node.GetChild(i),list);
			}
		}

		private void GetSnapTargets(ISceneNode node, SceneNodeList list)
		{
			if (node == null)
			{
				return;
			}
			if (node.HasSnapPoints)
			{
				list.Add(node);
			}

			for (int i=0;i<node.ChildCount;++i)
			{			
				GetSnapTargets(node.GetChild(i),list);
			}
		}

		private bool HasSnapPoints(ISceneNode node)
		{
			if (node == null)
			{
				return false;
			}
			if (node.HasSnapPoints)
			{
				return true;
			}

			for (int i=0;i<node.ChildCount;++i)
			{			
				if (HasSnapPoints(node.GetChild(i)))
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Adds a node ressource in this SceneGraph.
		/// </summary>
		/// <remarks>
		/// The complete tree of the specified node, and all of its children, will be added to this SceneGraph.
		/// 
		/// SceneGraph does not maintain the hierarchy of SceneNodes, it only registers lights, drawable
		/// objects, and all of their children. In other words, the Lights and Objects 
		/// collections are "flattened" versions of the SceneNode hierarchy.<br></br>
		/// When adding a node, the complete hierarchy rooted at the specified node is added to 
		/// either the Lights collection or the Objects collection, without preserving the parenting 
		/// relationships of the hierarchy.
		/// </remarks>
		/// <param name="node">The SceneNode to add to this SceneGraph.</param>
		public void AddObject(ISceneNode node)
		{
            SceneManager.GetRenderLock();
            try
            {

            SceneNodeList lights = new SceneNodeList();
			GetAllLights(node,lights);
			foreach(ISceneNode light in lights)
			{
				this.m_Lights.Add(light);
			}

            Measurement3DList measures = new Measurement3DList();
            GetAllMeasures(node, measures);
            foreach (Measurement3D measure in measures)
            {
                this.m_Measures.Add(measure);
            }

            Text3DList texts = new Text3DList();
            GetAllTexts(node, texts);
            foreach (Text3D text in texts)
            {
                this.m_Texts.Add(text);
            }

            ColoredLine3List colLine3 = new ColoredLine3List();
            GetAllLines3D(node, colLine3);
            lock(this.m_Lines3D)
			{
				foreach (ColoredLine3 cl in colLine3)
				{
					this.m_Lines3D.Add(cl);
				}
			}
			// Update the snap Targets
			if (HasSnapPoints(node))
			{
				this.m_SnapTargets.Add(node);

                SceneNodeList snTg = new SceneNodeList();
                GetSnapTargets(node, snTg);

				foreach (ISceneNode snT in snTg)
				{
					m_ObjectsWithSnapPoints.Add(snT);
				}
			}
			
			// Add the SceneNode to the Objects
			this.m_Objects.Add(node);
			

			// Update the display Lists
			DisplayListList displayLists = new DisplayListList();
			GetAllDisplayLists(node,displayLists);
			foreach (IDisplayList dl in displayLists)
			{
				this.m_DrawableObjects.Add(dl);
			}

			node.BoundsChanged +=new EventHandler(UpdateBounds);
			this.m_BoundsNotUpdated = true;

			foreach (IRenderer renderer in SceneManager.Renderers)
			{
				renderer.ObjectAddedToSceneGraph(displayLists);
			}
			
            }
            finally
            {
                SceneManager.ReleaseRenderLock();
            }
        }

		/// <summary>
		/// Removes the specified ressource from this SceneGraph.
		/// </summary>
		/// <remarks>
		/// The complete SceneNode hierarchy rooted at the specified node will be removed from this 
		/// SceneGraph. This removal is done by first finding all lights and drawable objects belonging 
		/// to the hierarchy, and then removing these objects from the Lights, Objects and 
		/// DrawableObjects collections.
		/// </remarks>
		/// <param name="node">The SceneNode to remove from this SceneGraph.</param>
		public void RemoveObject(ISceneNode node)
		{
            SceneManager.GetRenderLock();
            try
            {
            SceneNodeList lights = new SceneNodeList();
			GetAllLights(node,lights);
			foreach (ISceneNode light in lights)
			{
				this.m_Lights.Remove(light);
			}
			
			Measurement3DList measures = new Measurement3DList();
			GetAllMeasures(node,measures);
			foreach (Measurement3D measure in measures)
			{
				this.m_Measures.Remove(measure);
			}

			Text3DList texts = new Text3DList();
			GetAllTexts(node,texts);
			foreach (Text3D text in texts)
			{
				this.m_Texts.Remove(text);
			}

			ColoredLine3List colLine3 = new ColoredLine3List();
			GetAllLines3D(node,colLine3);
			lock (this.m_Lines3D)
			{
				foreach (ColoredLine3 cl in colLine3)
				{
					for (int i=this.m_Lines3D.Count-1; i>=0; i--)
					{
						if (this.m_Lines3D[i].ParentNode == cl.ParentNode)
						{
							this.m_Lines3D.RemoveAt(i);
							break;
						}
					}
				}
			}

			// Update the Snap Target list
			if (this.HasSnapPoints(node))
			{
				this.m_SnapTargets.Remove(node);

                SceneNodeList snTg = new SceneNodeList();
				GetSnapTargets(node,snTg);
				
				foreach (ISceneNode snT in snTg)
				{
					m_ObjectsWithSnapPoints.Remove(snT);	
				}
			}

			this.m_Objects.Remove(node);

			DisplayListList displayLists = new DisplayListList();
			GetAllDisplayLists(node, displayLists);
			foreach (IDisplayList dl in displayLists)
			{
				this.m_DrawableObjects.Remove(dl);
			}

			foreach (IRenderer renderer in SceneManager.Renderers)
			{
				renderer.ObjectRemovedFromSceneGraph(displayLists);
			}

			// unbind measures bound to the removed node 
			for (int i=m_Measures.Count-1; i>=0; i--)
			{
				if (m_Measures[i].Node1 == node || m_Measures[i].Node2 == node)
				{
					m_Measures.RemoveAt(i);
				}
			}

			node.BoundsChanged -= new EventHandler(UpdateBounds);
			this.m_BoundsNotUpdated = true;
            }
            finally
            {
                SceneManager.ReleaseRenderLock();
            }
        }

        /// <summary>
        /// Removes the specified ressource from the Objects collection if it does not belong to this SceneGraph any more.
        /// </summary>
        public void ObjectReparented(ISceneNode node)
        {
            if (m_Objects.Contains(node))
            {
                if (!node.IsInternal)
                {
                    m_Objects.Remove(node);
                }
            }
        }

		/// <summary>
		/// Clears all the SceneNodes of this SceneGraph.
		/// </summary>
		public void ClearScene()
		{
            // remove from user objects
            for(int j = m_Objects.Count - 1; j >= 0; --j) 
            {
                ISceneNode node = m_Objects[j];
                if (node == null)
                {
                    m_Objects.RemoveAt(j);
                    continue;
                }
				if (!node.IsInternal) 
				{
					m_Objects.RemoveAt(j);
					SceneManager.DisposeSceneNode(node);
				}

			}

            // remove from user lights
            for (int j = m_Lights.Count - 1; j >= 0; --j)
            {
                if (m_Lights[j] == null || !m_Lights[j].IsInternal) 
                {
                    m_Lights.RemoveAt(j);
                    continue;
                }
            }

            // clear measurements
            foreach (Measurement3D measure in m_Measures)
            {
                measure.Node1 = measure.Node2 = null;
                measure.Position1 = measure.Position2 = null;
            }
            m_Measures.Clear();

            // clear texts
            m_Texts.Clear();

			// clear lines
			m_Lines3D.Clear();

			// clear snap targets
			m_SnapTargets.Clear();
			m_ObjectsWithSnapPoints.Clear();

			// clear displaylists
			m_DrawableObjects.Clear();


			this.m_BoundsNotUpdated = true;
		}

		public virtual bool GetRayIntersection(Ray r, ISceneNode ignoreNode, ref ISceneNode node, Vector3 pos, Vector3 nrm, Vector2 tex, out int face)
		{			
			bool hit = false;

			face = -1;

			if (!WorldBounds.IntersectsRay(r))
			{
				return false;
			}
			else
			{	
				foreach(ISceneNode n in m_Objects)
				{
					if (n == null)
					{
						continue;
					}
					if (n == ignoreNode)
					{
						continue;
					}

					Ray tmp = new Ray(r);
					ISceneNode tmpNode = null;
					Vector3 tmpPos = new Vector3();
					Vector3 tmpNrm = null;
					if (nrm != null)
					{
						tmpNrm = new Vector3();
					}
                    int tmpFace;
					Vector2 tmpTex = null;
					if (tex != null)
					{
						tmpTex = new Vector2();
					}
					if (n.GetRayIntersection(tmp, ref tmpNode, tmpPos,tmpNrm,tmpTex, out tmpFace) && tmpNode != null)
					{
						if (tmp.length < r.length)
						{
							r.length = tmp.length;
							node = tmpNode;
                            face = tmpFace;
							pos.CopyValuesFrom(tmpPos);
							if (nrm != null)
							{
								nrm.CopyValuesFrom(tmpNrm);
							}
							if (tex != null)
							{
								tex.CopyValuesFrom(tmpTex);
							}
							hit = true;
						}
					}
				}
				return hit;
			}			
		}


		public virtual bool GetRayIntersection(Ray r, ISceneNodeList ignoreNodes, ref ISceneNode node, Vector3 pos, Vector3 nrm, Vector2 tex, out int face)
		{			
			bool hit = false;

			face = -1;

			if (!WorldBounds.IntersectsRay(r))
			{
				return false;
			}
			else
			{	
				foreach(ISceneNode n in m_Objects)
				{
					if (n == null)
					{
						continue;
					}
					if (ignoreNodes != null)
					{
						if (ignoreNodes.IndexOf(n) >= 0)
						{
							continue;
						}
					}

					Ray tmp = new Ray(r);
					ISceneNode tmpNode = null;
					Vector3 tmpPos = new Vector3();
					Vector3 tmpNrm = null;
					if (nrm != null)
					{
						tmpNrm = new Vector3();
					}
                    int tmpFace;
					Vector2 tmpTex = null;
					if (tex != null)
					{
						tmpTex = new Vector2();
					}
					if (n.GetRayIntersection(tmp, ref tmpNode, tmpPos, tmpNrm, tmpTex, out tmpFace) && tmpNode != null)
					{
						if (tmp.length < r.length)
						{
							r.length = tmp.length;
							node = tmpNode;
                            face = tmpFace;
							pos.CopyValuesFrom(tmpPos);
							if (nrm != null)
							{
								nrm.CopyValuesFrom(tmpNrm);
							}
							if (tex != null)
							{
								tex.CopyValuesFrom(tmpTex);
							}
							hit = true;
						}
					}
				}
				return hit;
			}			
		}

		public virtual bool SaveAsObject(string filename)
		{
			// Find number of nodes that are not internal
			int nb = 0;
            ISceneNodeList nodes;
			foreach (ISceneNode node in Objects)
			{
				if (node == null)
				{
					continue;
				}
				if (!node.IsInternal)
				{
					nb++;
				}
			}
			// Check if more than 1 element: if yes, create a node elementlist
			if (nb == 0)
			{
				return false;
			}
			if (nb == 1)
			{
				foreach (ISceneNode node in Objects)
				{
					if (node == null)
					{
						continue;
					}
					if (!node.IsInternal)
					{
						return SceneManager.WriteSceneNode(node,filename);
					}
				}
			}

			nodes = new SceneNodeList();
			foreach(ISceneNode node in Objects)
			{
				if (node == null)
				{
					continue;
				}
				if (!node.IsInternal)
				{
					nodes.Add(node);
				}
			}

			return SceneManager.WriteSceneNode(nodes,filename);
		}

		public virtual Measurement3D NewMeasure()
		{
			Measurement3D measure = new Measurement3D();
			int i = m_Measures.Add(measure);
			return measure;
		}

		public virtual void RemoveMeasure(int Index)
		{
			if (Index < 0 || Index >= m_Measures.Count)
			{
				return;
			}
			m_Measures.RemoveAt(Index);
		}

		public virtual Text3D NewText()
		{
			Text3D text = new Text3D();
			m_Texts.Add(text);
			return text;
		}

		public virtual void RemoveText(int Index)
		{
			if (Index < 0 || Index >= m_Texts.Count)
			{
				return;
			}
			m_Texts.RemoveAt(Index);
		}

		public virtual void UpdateSnapPoints()
		{
			this.m_SnapTargets.Clear();
			this.m_ObjectsWithSnapPoints.Clear();

            foreach (Public.ISceneNode node in this.m_Objects)
            {
                if (HasSnapPoints(node))
                {
                    this.m_SnapTargets.Add(node);

                    SceneNodeList snTg = new SceneNodeList();
                    GetSnapTargets(node, snTg);

                    foreach (ISceneNode snT in snTg)
                    {
                        m_ObjectsWithSnapPoints.Add(snT);
                    }
                }
            }
		}

		

		private void UpdateBounds(object sender, System.EventArgs e)
		{
			this.m_BoundsNotUpdated = true;
		}
	}
}
