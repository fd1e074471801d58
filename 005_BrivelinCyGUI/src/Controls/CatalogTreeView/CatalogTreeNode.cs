using System;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
	/// <summary>
	/// A base catalog treenode that must be subclassed for a catalog or producer based
	/// treenode. This class is used in a CatalogTreeView. 
	/// </summary>
	public abstract class CatalogTreeNode
	{
		/// <summary>
		/// Left null by default, unlike the two strings below, so Equals and GetHashCode must allow
		/// a null path.
		/// </summary>
		private string _previewImagePath;
		private string _previewDescription = string.Empty;
		private string _rootDirectory = string.Empty;
		private CatalogTreeNodeType _nodeType;
		/// <summary>
		/// Never used by Equals or GetHashCode, so two nodes with different data objects can still
		/// compare equal.
		/// </summary>
		private object _advancedDataContainer;
		///<summary>
		///An icon that is used to display by this Treenode within the catalog treeview.
		///</summary>
		protected System.Drawing.Image icon;
		/// <summary>
		/// Default constructor.
		/// </summary>
		protected CatalogTreeNode()
		{
		}

 		/// <summary>
		/// The image path which is used to display an image within the catalog treeview. This applies only
		/// to CatalogTreeNodeInfo and CatalogTreeNodeProducerInfo nodes.
		/// </summary>
		public string PreviewImagePath
		{
			get 
			{
				return _previewImagePath;
			}
			set 
			{
				_previewImagePath = value;
			}
		}
        
		/// <summary>
		/// A description which is used by the catalog treeview as the title for this node. In a producer
		/// catalogtreenode, this is the printer name. In a catalog treenode this is the catalog name.
		/// </summary>
		public string PreviewDescription
		{
			get 
			{
				return _previewDescription;
			}
			set 
			{
				_previewDescription = value;
			}
		}

		/// <summary>
		/// The type of the node being used by the catalogtreeview.
		/// </summary>
		public CatalogTreeNodeType NodeType
		{
			get 
			{
				return _nodeType;
			}
			set 
			{
				_nodeType = value;
			}
		}

		/// <summary>
		/// The root directory of a producer or catalog that is associated with
		/// this node.
		/// </summary>
		public string RootDirectory
		{
			get 
			{
				return _rootDirectory;
			}
			set 
			{
				_rootDirectory = value;			
			}
		}
		
		/// <summary>
		/// Allows a user to set their own object and stores it in the Node. This can be
		/// used to associate that object with the CatalogTreeNode for later use.
		/// </summary>
		public object AdvancedDataContainer
		{
			get 
			{
				return _advancedDataContainer;
			}
			set 
			{
				_advancedDataContainer = value;			
			}
		}
		/// <summary>
		/// Sets or gets the icon for the catalog treenode.
		/// </summary>
		public System.Drawing.Image Icon
		{
			get 
			{
				return icon;
			}
			set 
			{
				icon = value;			
			}
		}
		
		/// <summary>
		/// Overrides the equals method.
		/// </summary>
		public override bool Equals(object obj)
		{
			// Two nodes are equal when directory, description, type and image path all match,
			// whatever their concrete subclass.
			CatalogTreeNode myNodeComparer = obj as CatalogTreeNode;

			if (myNodeComparer == null)
				return false;

			if(this._rootDirectory == myNodeComparer._rootDirectory &&
				this._previewDescription == myNodeComparer._previewDescription &&
				this._nodeType == myNodeComparer._nodeType &&
				this._previewImagePath == myNodeComparer._previewImagePath)
			{
				return true;
			}
			return false;		
		}

		/// <summary>
		/// Overrides the gethashcode.
		/// </summary>
		public override int GetHashCode()
		{
			// The hash uses the same four fields as Equals. A null string field contributes
			// zero to the hash.
			return (_previewDescription == null ? 0 : _previewDescription.GetHashCode()) ^ (_rootDirectory == null ? 0 : _rootDirectory.GetHashCode())
				 ^ _nodeType.GetHashCode() ^ (_previewImagePath == null ? 0 : _previewImagePath.GetHashCode());
		}
		
		/// <summary>
		/// Overrides the operator equality comparision.
		/// </summary>
		public static bool operator ==(CatalogTreeNode left, CatalogTreeNode right) 
		{
			// Casting to object stops these checks from calling this operator again and recursing.
			if ((object)left == (object)right) 
				return true;
			if (((object)left == null) || ((object)right == null)) 
				return false;
			return left.Equals(right);
		}

		/// <summary>
		/// Overrides the operator not equals comparision.
		/// </summary>
		public static bool operator !=(CatalogTreeNode left, CatalogTreeNode right) 
		{
			return !(left == right);
		}
	}
}
