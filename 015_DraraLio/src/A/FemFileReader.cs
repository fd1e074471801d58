/*
 * Reads plain-text finite element input into the node, element, boundary and material tables, one
 * line of fields at a time through ReadFields, which skips blank lines and lines starting with
 * '#'. A mesh is read strictly in order: a header with node and element counts, the node lines,
 * the triangle lines, a boundary count and the boundary lines, and in one overload a material
 * section read from the same open reader. ReadMaterialAndBoundaryFile reads a material section and
 * then grouped boundary conditions into a boundary table it never allocates. Each table's Allocate
 * returns early once it has run, so refilling a used table keeps its old size.
 */
using System;
using System.IO;

using DraraLio.FemMath;


namespace A
{
    using A;

    /// <summary>
    ///  Opens ".fem" files and fills the FEMProblem
    /// structure.
    /// </summary>
    internal class FemFileReader
    {

        #region Private Code

        /// <summary>
        /// Every reader is static, so an instance holds no state.
        /// </summary>
        public FemFileReader() {}

        /// <summary>
        /// Returns through data1 the first trimmed line not starting with '#', echoing each line
        /// read to the console; at end of stream data1 ends up null and the text of GI.L(8799) is
        /// printed.
        /// </summary>
        private static void ReadDataLine(out string data1, StreamReader str1)
        {
            // Skip comments
            while ((data1 = str1.ReadLine()) != null)
            {
                Console.WriteLine(data1);
                data1 = data1.Trim();
                if (data1[0] != '#')
                    return;
            }
            Console.WriteLine(GI.L(8799));

        }

        /// <summary>
        /// Splits input string into an array of strings, each corresponding
        ///  to a nom empty field of the text file.
        /// </summary>
        /// <param name="str1"></param>
        /// <returns></returns>
        private static string[] ReadFields(StreamReader str1)
        {
            // next row
            string data1;
            while ((data1 = str1.ReadLine()) != null)
            {
                data1 = data1.Trim();
                if (data1.Length < 1)
                    continue;

                if (data1[0] != '#')
                {
                    // Splitting on single spaces leaves an empty string for each extra space, so
                    // tokens are counted and then copied to drop them; "1  2.5 3" splits into "1",
                    // "", "2.5", "3" and yields three fields. Tabs are not separators.
                    string[] dum = data1.Split(' ');
                    // count none empty fields
                    int cnt = 0;
                    foreach (string str in dum)
                    {
                        if (str.Length > 0)
                            cnt++;
                    }
                    if (cnt < 1)
                        return null;

                    string[] s = new string[cnt];
                    // copy
                    cnt = 0;
                    foreach (string str in dum)
                    {
                        if (str.Length > 0)
                            s[cnt++] = str;
                    }

                    return s;
                }

            }

            // End of stream: a message is printed and null is returned instead of fields.
            Console.WriteLine(GI.L(8799));
            return null;
        }
        #endregion

        #region Static methods


        /// <summary>
        /// Expects a material section, a line with the group count, one line per group giving its
        /// line count and type, then every group's lines in group order. The boundary table must
        /// already be allocated, for example by ReadMesh, or SetBlockConditions drops every write
        /// as out of range.
        /// </summary>
        public static bool ReadMaterialAndBoundaryFile(string str1, MaterialPropertyTable materials, BoundaryBlockTable boundaries) 
        {
            if (!File.Exists(str1))
                throw new Exception(str1+GI.L(3976));

            using(StreamReader data1 = File.OpenText(str1))
            {
                ReadMaterials(materials, data1);
                string[] s;
                s = ReadFields(data1);
                int num1 = Convert.ToInt32(s[0]);
                int[] numb = new int[num1];
                int[] namb = new int[num1];
                for (int a = 0; a < num1; a++) 
                {
                    s = ReadFields(data1);
                    numb[a] = Convert.ToInt32( s[0] );
                    namb[a] = Convert.ToInt32( s[1] );
                }

                for (int a = 0; a < num1; a++)
                {
                    for (int str2 = 0; str2 < numb[a]; str2++) 
                    {
                        s = ReadFields(data1);
                        if(namb[a] == 3)
                        {
                            int node = Convert.ToInt32( s[0] );
                            double par1 = Convert.ToDouble( s[1] );
                            double par2 = Convert.ToDouble( s[2] );
                            // The first field is the block index, the 1-based group number becomes
                            // the boundary node and the group type the element-in-triangle value;
                            // line "5 20.0 0.3" in group 1 of type 3 fills block 5 with node 1,
                            // type 3, 20.0 and 0.3.
                            boundaries.SetBlockConditions(node, a+1, namb[a], par1, par2);
                        } 
                        else {
                            int node1 = Convert.ToInt32( s[0] );
                            double par1 = Convert.ToDouble( s[1] );
                            // Lines of other types carry one parameter, so the second is stored as
                            // zero.
                            double par2 = 0;
                            boundaries.SetBlockConditions(node1, a+1, namb[a], par1, par2);
                        }
                    }
                }
            }




            return true;
        }


        internal static void ReadMaterials(MaterialPropertyTable materials, StreamReader str1)
        {
            string[] data1;
            data1 = ReadFields(str1);

            int cnt_triangles = -1;
            // The header gives the entry count and, optionally, a second number that selects the
            // line layout below.
            cnt_triangles = Convert.ToInt32(data1[0]);

            int cnt_materials = 0;
            if(data1.Length > 1)
                cnt_materials = Convert.ToInt32(data1[1]);            
            
            // Does nothing if the table was allocated before, so a larger count than the first one
            // leaves later entries ignored by SetMaterial.
            materials.Allocate(cnt_triangles);            
            for(int a=1; a <= cnt_triangles; a++)
            {
                data1 = ReadFields(str1);
                double p,S;
                // With a second header value of 1, both values come from field 1: "4 45.0" gives
                // KX = KY = 45.0. Otherwise a two-field line "2.0 3.0" gives KX 2.0 and KY 3.0,
                // and a longer line skips its leading field.
                if(cnt_materials == 1) // Poisson with homogeneous K
				{
					p = S = Convert.ToDouble(data1[1]);
				}
                else if(data1.Length == 2)
                {
                    p = Convert.ToDouble(data1[0]);
                    S = Convert.ToDouble(data1[1]);                    
                }
                else
                {
                    p = Convert.ToDouble(data1[1]);
                    S = Convert.ToDouble(data1[2]);
                }
                // Only KX and KY are written; entries are numbered by line order, not by any
                // number in the line.
                materials.SetMaterial(a , p, S);               
            }
        }

        /// <summary>
        /// Read fem-file.
        /// </summary>
        /// <param name="str1"></param>
        /// <param name="arrow1"></param>
        /// <param name="cart1"></param>
        /// <param name="cart2"></param>
        /// <param name="elem1"></param>
        /// <param name="cond1"></param>
        /// <param name="num1"></param>
        /// <param name="str2"></param>
        /// <returns></returns>
        public static bool ReadFemFile(string str1, DraraLio.FemMath.StiffnessMatrixBase arrow1, FemVector cart1, FemVector cart2, DraraLio.Fem2DHeat.CoordinateTable elem1, 
            DraraLio.Fem2DHeat.ElementTable cond1, BoundaryBlockTable num1, MaterialPropertyTable str2)
        {
            // A missing file raises an Exception whose message starts with the path.
            if (!File.Exists(str1))
                throw new Exception(str1+GI.L(3976));
	
            using(StreamReader data1 = File.OpenText(str1))
            {
                // The material section follows the mesh in the file, so the mesh must be read
                // first.
                ReadMesh(arrow1, cart1, cart2, elem1, cond1, num1, data1);
                // Materials
                ReadMaterials(str2, data1);
                data1.Close();
            }

            return true;
        }

        /// <summary>
        /// Read fem file from file.
        /// </summary>
        /// <param name="str1"></param>
        /// <param name="arrow1"></param>
        /// <param name="cart1"></param>
        /// <param name="cart2"></param>
        /// <param name="elem1"></param>
        /// <param name="cond1"></param>
        /// <param name="num1"></param>
        /// <returns></returns>
        public static bool ReadFemFile(string str1, DraraLio.FemMath.StiffnessMatrixBase arrow1, FemVector cart1, FemVector cart2, DraraLio.Fem2DHeat.CoordinateTable elem1, 
            DraraLio.Fem2DHeat.ElementTable cond1, BoundaryBlockTable num1)
        {
            if (!File.Exists(str1))
                throw new Exception(str1+GI.L(3976));
			
            // The finally block disposes the reader even when ReadMesh throws.
            StreamReader data1 = File.OpenText(str1);
            try
            {
                ReadMesh(arrow1, cart1, cart2, elem1, cond1, num1, data1);
                data1.Close();
            }
            finally
            {
                if (data1 != null)
                    ((IDisposable)data1).Dispose();
            }
            

            return true;
        }

        /// <summary>
        /// Run-time part (need open file allready)
        /// </summary>
        /// <param name="arrow1"></param>
        /// <param name="cart1"></param>
        /// <param name="cart2"></param>
        /// <param name="elem1"></param>
        /// <param name="cond1"></param>
        /// <param name="num1"></param>
        /// <param name="data1"></param>
        private static void ReadMesh(DraraLio.FemMath.StiffnessMatrixBase arrow1, FemVector cart1, FemVector cart2, DraraLio.Fem2DHeat.CoordinateTable elem1, 
            DraraLio.Fem2DHeat.ElementTable cond1, BoundaryBlockTable num1, StreamReader data1)
        {
            string[] input;
            input = ReadFields(data1);

            // Header fields are the node count and the element count; both size all the tables
            // below.
            int numnod = Convert.ToInt32(input[0]);
            // Get number of elements
            int numel = Convert.ToInt32(input[1]);

            arrow1.Init(numnod,numnod);
            cart1.Init(numnod);
            cart2.Init(numnod);
            elem1.Allocate(numnod); // node array
            cond1.Allocate(numel); // element array

            // Load the node coordinates
            for (int a = 1; a <= numnod; a++)
            {
                // Node lines are "number x y"; the number is ignored and the node goes to slot a,
                // so nodes must be listed in order.
                input = ReadFields(data1);
                // input = {NodeNumber, x, y}
                int iNode = elem1.SetNode(a, Convert.ToDouble(input[1]), Convert.ToDouble(input[2]) );
            }

            for (int a = 1; a <= numel; a++)
            {
                // Triangle lines are "number n1 n2 n3 material"; the number is ignored and every
                // triangle is marked for refinement.
                input = ReadFields(data1);
                // input = {TriangleNumber, Node1, Node2, Node3, MB }
                cond1.AddTriangle(a, Convert.ToInt32(input[1]), Convert.ToInt32(input[2]),Convert.ToInt32(input[3]),Convert.ToInt32(input[4]), true); // ny element
            }
            input = ReadFields(data1);
			
            int numberNeuman = Convert.ToInt32(input[0]);  
	
            // Allocate also resets entries to -1 and -1e300, but only on its first call for this
            // table.
            num1.Allocate(numberNeuman);                
            for (int a = 1; a <= numberNeuman; a++)
            {
                input = ReadFields(data1);
                // A three-field line "index start end" sets only the start and end nodes; the
                // other values keep their defaults.
                if(input.Length == 3)
                {
                    int node = Convert.ToInt32(input[1]);
                    int elementInTri = Convert.ToInt32(input[2]);

                    num1.SetBlockNodes(a, node, elementInTri);

                }
                else
                {
                    // Any other line needs at least six fields: "7 12 13 1 20.0 0.5" for a = 1
                    // gives start 12, end 13, boundary node 7, element-in-triangle 1 and
                    // parameters 20.0 and 0.5.
                    int blockValue = Convert.ToInt32(input[0]);
                    int node = Convert.ToInt32(input[1]);					             
				
                    int elementInTri = Convert.ToInt32(input[2]);

                    int elemType = Convert.ToInt32(input[3]);

                    double par1 = Convert.ToDouble(input[4]);

                    double par2 = Convert.ToDouble(input[5]);
                    num1.SetBlockNodes(a, node, elementInTri);
                    num1.SetBlockConditions(a, blockValue, elemType, par1, par2);
                }
    
            }
        }

        #endregion
    }
}
