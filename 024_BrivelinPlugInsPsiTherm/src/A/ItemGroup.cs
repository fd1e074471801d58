/*
 * Pairs one main MeshEdge with a list of related MeshEdges, which starts empty.
 */
using Brivelin;
using Brivelin.CyMath;
using System.Collections.Generic;

namespace A
{
    class ItemGroup
    {
        public MeshEdge Main;
        public List<MeshEdge> Related = new List<MeshEdge>();

        public ItemGroup(MeshEdge main)
        {
            this.Main = main;
        }
    }

}
