using System;
using System.IO;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// Reads the mesh and result files line by line: each call gives the tokens of the next line
    /// that holds any (split on spaces and tabs), null at the end of the file.
    /// </summary>
    internal class LineParse
    {
        private readonly TextReader reader;

        public LineParse(TextReader reader)
        {
            this.reader = reader;
        }

        public string[] ParseLine()
        {
            string line;
            while ((line = reader.ReadLine()) != null)
            {
                string[] tokens = line.Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (tokens.Length > 0)
                    return tokens;
            }
            return null;
        }
    }
}
