using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using A;


namespace Brivelin.MeltaBex.Geometry
{
  // array of the vertices
  public class VertexArray
  {
    /// <summary>
    /// Parallel arrays: item i uses vertices[3i..3i+2], normals[3i..3i+2] and texCoords[2i..2i+1].
    /// </summary>
    private double[]            vertices; // each vertex has 3 coords only
    // in the given order
    private double[]               normals; // order : normal X , normal Y , normal Z
    private double[]              texCoords; // order : texture coord.U , texture coord. V

    private int              count = 0; // count of items (vertices)
    private int              capacity = 0; // capacity (in items)


    // constructor
    public VertexArray()
    {
    }


    // clone
    public VertexArray Clone()
    {
      VertexArray newObj = new VertexArray();
      if( vertices != null )
        newObj.vertices = (double[])vertices.Clone();
      if( normals != null )
        newObj.normals = (double[])normals.Clone();
      if( texCoords != null )
        newObj.texCoords = (double[])texCoords.Clone();
      newObj.count = count;
      // The clone keeps the same capacity, including unused slots, and shares no arrays with the
      // source.
      newObj.capacity = capacity;
      return newObj;
    }


    // get one item
    public Vertex GetItem( int index )
    {
      Vertex item;
      item.x = vertices[index * 3];
      item.y = vertices[index * 3 + 1];
      item.z = vertices[index * 3 + 2];
      item.nx = normals[index * 3];
      item.ny = normals[index * 3 + 1];
      item.nz = normals[index * 3 + 2];
      item.u = texCoords[index * 2];
      item.v = texCoords[index * 2 + 1];
      return item;
    }


    // set one item
    public void PutItem( int index , ref Vertex vtx )
    {
      vertices[index * 3] = vtx.x;
      vertices[index * 3 + 1] = vtx.y;
      vertices[index * 3 + 2] = vtx.z;
      normals[index * 3] = vtx.nx;
      normals[index * 3 + 1] = vtx.ny;
      normals[index * 3 + 2] = vtx.nz;
      texCoords[index * 2] = vtx.u;
      texCoords[index * 2 + 1] = vtx.v;
    }


    // private set capacity
    private void SetCapacity( int value )
    {
      if( value == capacity )
        return;
      // The first allocation creates fresh arrays; nothing is copied.
      if( capacity == 0 )
      {
        vertices = new double[value * 3];
        normals = new double[value * 3];
        texCoords = new double[value * 2];
        capacity = value;
        return;
      }

      if( value == 0 )
      {
        Clear();
        return;
      }

      // reallocate data arrays
      double[] newVertices , newNormals , newTexCoords;
      newVertices = new double[value * 3];
      newNormals = new double[value * 3];
      newTexCoords = new double[value * 2];
      if( count > 0 )
      {
        // Shrinking below count truncates items and lowers count to match.
        if( count <= value )
        {
          Array.Copy( vertices , newVertices , count * 3 );
          Array.Copy( normals , newNormals , count * 3 );
          Array.Copy( texCoords , newTexCoords , count * 2 );
        }
        else
        {
          Array.Copy( vertices , newVertices , value * 3 );
          Array.Copy( normals , newNormals , value * 3 );
          Array.Copy( texCoords , newTexCoords , value * 2 );
          count = value;
        }
      }
      vertices = newVertices;
      normals = newNormals;
      texCoords = newTexCoords;
      capacity = value;
    }


    // grow array capacity
    private void Grow()
    {
      int delta;
      // Growth is 64 up to 256 items, then 256 up to 1024, then 25%; for example, 2048 grows to
      // 2560.
      if( capacity > 1024 )
        delta = capacity / 4;
      else if( capacity > 256 )
        delta = 256;
      else
        delta = 64;
      SetCapacity( capacity + delta );
    }


    // public count
    public int Count
    {
      get
      {
        return count;
      }
    }


    // Add new item and return it index
    public int Add( ref Vertex vtx )
    {
      if( count == capacity )
        Grow();

      PutItem( count , ref vtx );
      count++;
      return count - 1;
    }


    // Insert new item at given index
    public void Insert( int idx , ref Vertex vtx )
    {
      if( idx < 0 || idx > count )
        throw new BaseArgumentOutOfRangeException( LN.L(241932) );

      // At most one slot is needed per insert, so a single Grow is always enough.
      if( count >= capacity )
        Grow();

      if( idx < count )
      {
        // Array.Copy handles overlapping ranges, so shifting the tail right by one item within the
        // same array is correct.
        Array.Copy( vertices , idx * 3 ,
          vertices , ( idx + 1 ) * 3 , ( count -
          idx ) * 3 );
        Array.Copy( normals , idx * 3 ,
          normals , ( idx + 1 ) * 3 , ( count -
          idx ) * 3 );
        Array.Copy( texCoords , idx * 2 ,
          texCoords , ( idx + 1 ) * 2 ,
          ( count - idx ) * 2 );
      }
      PutItem( idx , ref vtx );
      count++;
    }


    // Reset count to zero
    public void Reset()
    {
      // Keeps the allocated arrays for reuse, unlike Clear.
      count = 0;
    }


    // Clear all
    public void Clear()
    {
      vertices = null;
      normals = null;
      texCoords = null;
      capacity = 0;
      count = 0;
    }


    // compare two indexed vertices
    private int Compare( int index1 , int index2 )
    {
      // check position
      for( int i = 0 ; i < 3 ; i++ )
      {
        double dVal = vertices[index1 * 3 + i] -
          vertices[index2 * 3 + i];
        if( dVal < -Vertex.Eps0 )
          return -1;
        if( dVal > Vertex.Eps0 )
          return 1;
      }

      // check texture coords
      for( int i = 0 ; i < 2 ; i++ )
      {
        double dVal = texCoords[index1 * 2 + i] -
          texCoords[index2 * 2 + i];
        if( dVal < -Vertex.Eps0 )
          return -1;
        if( dVal > Vertex.Eps0 )
          return 1;
      }

      // check normal vector
      for( int i = 0 ; i < 3 ; i++ )
      {
        double dVal = normals[index1 * 3 + i] -
          normals[index2 * 3 + i];
        if( dVal < -Vertex.Eps0 )
          return -1;
        if( dVal > Vertex.Eps0 )
          return 1;
      }

      return 0;
    }


    // compare vertex in array at index with another one
    private int Compare( int index , ref Vertex vtx )
    {
      // check position
      double val = vertices[index * 3] - vtx.x;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;
      val = vertices[index * 3 + 1] - vtx.y;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;
      val = vertices[index * 3 + 2] - vtx.z;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;

      // check texture coords
      val = texCoords[index * 2] - vtx.u;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;
      val = texCoords[index * 2 + 1] - vtx.v;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;

      // check normal vector
      val = normals[index * 3] - vtx.nx;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;
      val = normals[index * 3 + 1] - vtx.ny;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;
      val = normals[index * 3 + 2] - vtx.nz;
      if( val < -Vertex.Eps0 )
        return -1;
      if( val > Vertex.Eps0 )
        return 1;

      return 0;
    }


    // swap two vertices
    private void Swap( int idx1 , int idx2 )
    {
      Vertex v = GetItem( idx1 );
      Vertex v2 = GetItem( idx2 );
      PutItem( idx1 , ref v2 );
      PutItem( idx2 , ref v );
    }


    // quick sort algorithm
    private void Sort( int start , int end )
    {
      int i = start;
      int j = end;
      // The pivot is copied by value, so swaps cannot change it during the partition.
      Vertex p = GetItem( ( start + end ) / 2 );
      do
      {
        while( Compare( i , ref p ) < 0 )
          i++;
        while( Compare( j , ref p ) > 0 )
          j--;
        if( i <= j )
        {
          Swap( i , j );
          i++;
          j--;
        }
      } while( i <= j );
      // Recursion depth grows on bad partitions, so very large, poorly ordered arrays can run
      // deep.
      if( start < j )
        Sort( start , j );
      if( i < end )
        Sort( i , end );
    }


    // sort all vertices
    public void Sort()
    {
      if( count <= 1 )
        return;
      Sort( 0 , count - 1 );
    }


    // return index of the vertex with the parameters in the vertex array
    // equals to the same parameters in vertex vtx , return vertex array index
    // eps0 is accuracy epsilon
    // -1 is returned when the vertex not found
    public int IndexOf( ref Vertex vtx , double eps0 )
    {
      // check position
      for( int i = 0 ; i < count ; i++ )
      {
        if( ( vertices[i * 3] + eps0 >= vtx.x ) &&
          ( vtx.x + eps0 >= vertices[i * 3] ) &&
          ( vertices[i * 3 + 1] + eps0 >= vtx.y ) &&
          ( vtx.y + eps0 >= vertices[i * 3 + 1] ) &&
          ( vertices[i * 3 + 2] + eps0 >= vtx.z ) &&
          ( vtx.z + eps0 >= vertices[i * 3 + 2] ) &&

          // check normals
          ( normals[i * 3] + eps0 >= vtx.nx ) &&
          ( vtx.nx + eps0 >= normals[i * 3] ) &&
          ( normals[i * 3 + 1] + eps0 >= vtx.ny ) &&
          ( vtx.ny + eps0 >= normals[i * 3 + 1] ) &&
          ( normals[i * 3 + 2] + eps0 >= vtx.nz ) &&
          ( vtx.nz + eps0 >= normals[i * 3 + 2] ) &&

          // check texture coords
          ( texCoords[i * 2] + eps0 >= vtx.u ) &&
          ( vtx.u + eps0 >= texCoords[i * 2] ) &&
          ( texCoords[i * 2 + 1] + eps0 >= vtx.v ) &&
          ( vtx.v + eps0 >= texCoords[i * 2 + 1] ) )
        {
          return i;
        }
      }

      return -1; // not found
    }


    // returns index of a vertex in the vertex array
    // equals to the position parameters of vtx Vector3
    // only. eps0 is accuracy epsilon
    // -1 is returned when the vertex not found
    public int IndexOf( Vector3 vtx , double eps0 )
    {
      // check position
      for( int i = 0 ; i < count ; i++ )
      {
        if( ( vertices[i * 3] + eps0 >= vtx.x ) &&
          ( vtx.x + eps0 >= vertices[i * 3] ) &&
          ( vertices[i * 3 + 1] + eps0 >= vtx.y ) &&
          ( vtx.y + eps0 >= vertices[i * 3 + 1] ) &&
          ( vertices[i * 3 + 2] + eps0 >= vtx.z ) &&
          ( vtx.z + eps0 >= vertices[i * 3 + 2] ) )
        {
          return i;
        }
      }

      return -1; // not found
    }


    // Searches Array by binary search algorithm for value vtx and returns
    // the index where vtx is located.
    // This method assumes that array is sorted!
    // If vtx is not found then index "~" is returned if the specified Value is not
    // found and a negative number is returned. If we correctly inverse all of the
    // returned negative indexes we can use index where vtx could be inserted to
    // maintain sort order
    public int IndexOfSorted( ref Vertex vtx )
    {
      // An empty array returns ~0 = -1, meaning insert at 0.
      if( count == 0 )
        return ~0;

      int low = 0;
      int high = count - 1;
      int middle;
      // Finds the lowest index not below vtx; exact bounds on a tie keep duplicates contiguous.
      while( low < high )
      {
        middle = ( low + high ) >> 1;
        if( Compare( middle , ref vtx ) >= 0 )
          high = middle;
        else
          low = middle + 1;
      }

      int cmp = Compare( low , ref vtx );
      if( cmp == 0 )
        return low;
      // Only possible when low is the last index and every item is smaller, so the insert point is
      // count.
      if( cmp < 0 )
        return ~( low + 1 );
      return ~low;
    }


    // Searches ArraySorted by binary search algorithm for vtx and returns
    // the index where vtx is located.
    // This method assumes that array is sorted!
    // If vtx is not found then index "~" is returned if the specified Value is not
    // found and a negative number is returned. If we correctly inverse all of the
    // returned negative indexes we can use index where vtx could be inserted to
    // maintain sort order
    public int IndexOfSorted( Vector3 vtx , double eps0 )
    {
      int low = 0;
      int high = count - 1;
      // Compares position only, so the array must be sorted by position first for this search to
      // hold.
      while( low <= high )
      {
        int mid = ( low + high ) >> 1;
        Vertex v = GetItem( mid );
        int cmp = v.CompareTo( vtx , eps0 );
        if( cmp == 0 )
          return mid;
        if( cmp < 0 )
          low = mid + 1;
        else
          high = mid - 1;
      }
      return ~low;
    }


    // Removes duplicated items from sorted arrays
    public void UniqueSorted()
    {
      VertexArray newArray = new VertexArray();
      for( int i = 0 ; i < count ; i++ )
      {
        Vertex vtx = GetItem( i );
        newArray.Add( ref vtx );
        int j; // new i
        // Skips the run of items equal to item i; i moves to the last one in the run, and the
        // outer i++ then leaves it.
        for( j = i + 1 ; j < count ; j++ )
        {
          // Each item is compared with the previous one in the run, not the first, so chains of
          // near-equal items merge even if the two ends differ by more than Eps0.
          if( Compare( i , j ) != 0 )
            break;
          i = j;
        }
      }

      // Swaps in the compacted arrays; capacity follows the new array's growth steps.
      Clear();
      vertices = newArray.vertices;
      normals = newArray.normals;
      texCoords = newArray.texCoords;
      count = newArray.count;
      capacity = newArray.capacity;
    }


    // find index of a vertex nearest to the point
    public int NearestVertex( Vector3 vtx )
    {
      int result = -1;
      // Starting value of 1e30: points further away than about 1e15 are never picked, and an empty
      // array returns -1.
      double L2 = 1.0e30;
      for( int i = 0 ; i < count ; i++ )
      {
        double dx = vtx.x - vertices[i * 3];
        double dy = vtx.y - vertices[i * 3 + 1];
        double dz = vtx.z - vertices[i * 3 + 2];
        double mdL2 = dx * dx + dy * dy + dz * dz;
        if( mdL2 < L2 )
        {
          result = i;
          L2 = mdL2;
        }
      }
      return result;
    }


    // vertices - array of vertices ; in triangle list order
    // each vertex has 3 coords (X , Y and Z) only
    public double[] Vertices
    {
      // Returns the internal array, which is longer than count*3 whenever capacity exceeds count.
      get
      {
        return vertices;
      }
    }


    // normals - array of normals ; in triangle list order
    // each normal have 3 coords (X , Y and Z)
    public double[] Normals
    {
      get { return normals; }
    }


    // texture coords - array of texture coords
    // each texture coords have 2 coords (U and V)
    public double[] TexCoords
    {
      get
      {
        return texCoords;
      }
    }
  }
}
