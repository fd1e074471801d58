using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCatalog
{
    /// <summary>
    /// Shows a 2D symbol file of the catalog in a 2D view, titled with its name.
    /// </summary>
    internal class InfoSymbol : Form
    {
        private readonly View2DControl view = new View2DControl();
        private readonly string filePath;

        public InfoSymbol(string filePath, string fileName)
        {
            this.filePath = filePath;
            Text = string.IsNullOrEmpty(fileName) ? System.IO.Path.GetFileName(filePath) : fileName;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(400, 300);
            view.Dock = DockStyle.Fill;
            Controls.Add(view);
            Load += OnLoadSymbol;
        }

        private void OnLoadSymbol(object sender, EventArgs e)
        {
            try
            {
                PersistentSymbol symbol = new SymbolLoader().LoadSymbol(filePath);
                if (symbol == null || symbol.V2DObjects == null)
                    return;
                V2DObjectList objects = symbol.V2DObjects;
                if (symbol.Transformation != null && symbol.Transformation != Matrix4.identityMatrix)
                    objects.Transform(symbol.Transformation);
                view.Add(objects, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, Strings.IOFailed, ex.Message, LoggingType.Error);
            }
        }
    }
}
