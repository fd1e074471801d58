namespace Brivelin.CyNcStruct
{
  using System.IO.IsolatedStorage;
  using System.Reflection;
  using System.Resources;
  using System.Security.Permissions;
	using Brivelin.PrilaZo;

	/// <summary>
	/// Gives access to the string resources embedded in this assembly under the base name
	/// "CyNcStruct".
	/// </summary>
	public sealed class ResourceHelper 
	{
    static readonly ResourceManager manager;
    /// <summary>
    /// Static constructor.
    /// </summary>
    static ResourceHelper() 
    {
      manager = new ResourceManager("CyNcStruct", typeof(ResourceHelper).Assembly);
		}

    public ResourceHelper() 
    {
    }

    /// <summary>
    /// Shortened version of GetString when resources may or may not be culture-sensitive.
    /// </summary>
    /// <param name="name">Resource name</param>
    static public string GetString(string name) 
    {
      // Resolves against the current UI culture. When the name is not found, ResourceManager
      // returns null.
      // The resources are not in the sources: without them the name comes back.
      try { return manager.GetString(name) ; }
      catch (MissingManifestResourceException) { return name; }
    }
	}
}
