/*
 * Declares a finite-element boundary element: its type, the boundary section it belongs to, its
 * node indices, its values, and Set_Bc, which applies it to a FemBaseStructure.
 */
using System;


namespace DraraLio.FemTopology
{
    /// <summary>
    /// Values 1 to 3 are Dirichlet, Neumann and Robin; 4 to 6 are their _3D forms, and 0 is none.
    /// </summary>
    public enum eIFemBoundaryType
    {        
        nothing = 0,
        dirichlet=1,
        neumann=2,        
        robin=3,
        dirichlet_3D=4,
        neumann_3D=5,
        robin_3D=6,        
    };

    public interface IFemBoundaryElement
    {
        eIFemBoundaryType Type{get;}
        int Section{get;} // boundary section indedx 0...FemBaseStructure.CntUserDefBcSection                        
        int[] Nodes{get;} // Nodes connected to boundary element
        double[] Values { get; } // Values(s)                
        void Set_Bc(FemBaseStructure fem);
    }
}
