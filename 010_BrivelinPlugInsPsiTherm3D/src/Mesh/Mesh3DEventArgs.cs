namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// A notice of the mesh generator to its protocol window: what happened (description), who
    /// sent it and its data (a message text, or null).
    /// </summary>
    public class Mesh3DEventArgs
    {
        public string description;
        public object sender;
        public object data;

        public Mesh3DEventArgs(string description, object sender, object data)
        {
            this.description = description;
            this.sender = sender;
            this.data = data;
        }
    }
}
