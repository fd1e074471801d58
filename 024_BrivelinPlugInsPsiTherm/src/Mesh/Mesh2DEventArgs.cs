namespace Brivelin.PlugIns.PsiTherm.Mesh {
    ///<summary>
    /// Ereignis-Klasse für 2D-Mesh
    /// 
    /// Diese Klasse stellt eine Ereignis-Klasse für 2D-Mesh dar. Sie beinhaltet Informationen über den Sender, die Daten und die Beschreibung des Ereignisses.
    ///</summary>
    public class Mesh2DEventArgs {
        /// <summary>
        /// Holds the object that raised the event. It is separate from the data payload and may
        /// differ from the sender passed to any handler.
        /// </summary>
        public object sender;
        public object data;
        /// <summary>
        /// This default is always overwritten by the constructor, which may also store null.
        /// </summary>
        public string description = "";
        public Mesh2DEventArgs(string description, object sender, object data) {
            this.sender = sender;
            this.data = data;
            this.description = description;
        }
    }
}
