/*
 * Maps Guid keys to ISceneNode values using the standard generic Dictionary.
 */
namespace Brivelin.MeltaBex.Collections {
    using Brivelin.MeltaBex.Public;

    public class SceneNodeDictionary : System.Collections.Generic.Dictionary<System.Guid, ISceneNode> {
    }
}
