/*
 * A growable array list of Transform3D references, with an optional mode that rejects adding the
 * same object twice. All state sits in one nested Data object: the backing array, the live count
 * and the uniqueness flag. Enumerators and read-only wrappers hold that same Data, so they see
 * every later change to the list. Add, Insert and AddRange grow the array through
 * Data.EnsureCapacity before writing, and every method reads or writes only the first Count slots.
 * Items are compared by reference identity, never by Equals, so both searching and the uniqueness
 * checks match the exact same instance.
 */
using System ;
using System.Collections ;
using NineRays.Obfuscator ;
using Brivelin.PrilaZo ;

namespace Brivelin.CyMath.Collections
{
[ Serializable ]
public class Transform3DList : ITransform3DList
{
#region Protected
/// <summary>
/// The only state of the list. Readonly means the Data object is never swapped out; Items inside it
/// is replaced whenever the capacity changes.
/// </summary>
[ NotObfuscate ] private readonly Data _data ;

/// <summary>
/// Wraps existing Data without copying it. ReadOnly relies on this, so the wrapper and the source
/// share storage.
/// </summary>
private Transform3DList( Data data )
{
_data = data ;
}
#endregion

#region Constructors
public Transform3DList()
{
_data = new Data() ;
// Allocated up front, so a new list holds 16 empty slots before the first Add.
_data.Items = new Transform3D [ Data.DefaultCapacity ] ;
}

public Transform3DList( int capacity )
{
if ( capacity < 0 )
throw new BaseArgumentOutOfRangeException( "capacity", capacity, "Argument185" ) ;

_data = new Data() ;
_data.Items = new Transform3D [ capacity ] ;
}

public Transform3DList( Transform3DList collection )
{
if ( collection == null )
throw new BaseArgumentNullException( "collection" ) ;

_data = new Data() ;
// Sized to exactly the source count. If the source is empty, the array has length 0, and the first
// Add then grows it to DefaultCapacity through EnsureCapacity.
_data.Items = new Transform3D [ collection.Count ] ;
_AddRange( collection._data.Items, collection.Count ) ;
}

public Transform3DList( Transform3D [ ] array )
{
if ( array == null )
throw new BaseArgumentNullException( "array" ) ;

_data = new Data() ;
_data.Items = new Transform3D [ array.Length ] ;
_AddRange( array, array.Length ) ;
}
#endregion

#region Properties
public virtual int Capacity
{
get { return _data.Items.Length ; }
set
	{
	// Shrinking below Count would drop live items, so it is refused. A value equal to the current
	// length does nothing, and 0 on an empty list gives a 16-slot array, not an empty one.
	if ( value < _data.Count )
		throw new BaseArgumentOutOfRangeException( "value", value, "Argument186" ) ;
	_data.SetCapacity( value ) ;
	}
}

public int Count
{
get { return _data.Count ; }
}

public virtual bool IsFixedSize
{
get { return false ; }
}

public virtual bool IsReadOnly
{
get { return false ; }
}

public bool IsSynchronized
{
get { return false ; }
}

public virtual bool IsUnique
{
get { return _data.IsUnique ; }
set
	{
	if ( value == _data.IsUnique )
		return ;
	// Turning the mode on checks the existing items first. If a duplicate is found, the exception
	// leaves the flag off.
	if ( value )
		_ValidateIsUnique() ;
	_data.IsUnique = value ;
	}
}

public virtual Transform3D this [ int index ]
{
get
	{
	if ( index < 0 )
		throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
	if ( index >= _data.Count )
		throw new BaseArgumentOutOfRangeException( "index", index, "Argument187" ) ;
	return _data.Items [ index ] ;
	}
set
	{
	if ( index < 0 )
		throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
	if ( index >= _data.Count )
		throw new BaseArgumentOutOfRangeException( "index", index, "Argument187" ) ;
	// The index is passed along so that storing the same reference back into its own slot is not
	// counted as a duplicate.
	if ( _data.IsUnique )
		_ValidateIsUnique( value, index ) ;
	_data.Items [ index ] = value ;
	}
}
#endregion

#region IList Implemenation
object IList.this [ int index ]
{
get { return this [ index ] ; }
set { this [ index ] = ( Transform3D ) value ; }
}

public object SyncRoot
{
// Read-only wrappers and enumerators share this Data object, so locking on it guards all views of
// the same storage.
get { return _data ; }
}
#endregion

#region ListBase.cs
public virtual int Add(
		Transform3D value )
{
if ( _data.IsUnique )
	_ValidateIsUnique( value ) ;

int index = _data.Count ;
// Growth happens only when every slot is full. For example, at Count 16 with length 16,
// EnsureCapacity(17) doubles the array to 32.
if ( index == _data.Items.Length )
	_data.EnsureCapacity( index + 1 ) ;

_data.Items [ index ] = value ;
// Returns the index of the new item, then increments the count.
return _data.Count++ ;
}

int IList.Add( object value )
{
return Add( ( Transform3D ) value ) ;
}

public virtual void AddRange(
		Transform3DList collection )
{
if ( collection == null )
	throw new BaseArgumentNullException( "collection" ) ;

_AddRange( collection._data.Items, collection.Count ) ;
}

public virtual void AddRange(
		Transform3D [ ] array )
{
if ( array == null )
	throw new BaseArgumentNullException( "array" ) ;

_AddRange( array, array.Length ) ;
}

public int BinarySearch(
		Transform3D value ,
		IComparer comparer )
{
// Searches only the live range. The items must already be sorted by the same comparer. If no match
// is found, Array.BinarySearch returns the bitwise complement of the insertion point.
return Array.BinarySearch( _data.Items, 0, _data.Count, ( Transform3D ) value, comparer ) ;
}

public int BinarySearch(
		int index ,
		int count ,
		Transform3D value ,
		IComparer comparer )
{
if ( index < 0 )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
if ( count < 0 )
	throw new BaseArgumentOutOfRangeException( "count", count, "Argument185" ) ;
if ( index + count > _data.Count )
	throw new BaseArgumentException( "count" ) ;
return Array.BinarySearch( _data.Items, index, count, ( Transform3D ) value, comparer ) ;
}

public virtual void Clear()
{
if ( _data.Count == 0 )
	return ;
// Nulls the used slots so the list stops referencing the removed items. The capacity stays the
// same.
Array.Clear( _data.Items, 0, _data.Count ) ;
_data.Count = 0 ;
}

public virtual object Clone()
{
// Clone copies references into a new list with capacity equal to Count and keeps the uniqueness
// flag. Both lists then point to the same Transform3D objects.
Transform3DList list = new Transform3DList( _data.Count ) ;
Array.Copy( _data.Items, 0, list._data.Items, 0, _data.Count ) ;
list._data.Count = _data.Count ;
list._data.IsUnique = _data.IsUnique ;
return list ;
}

public bool Contains(
		Transform3D value )
{
return ( IndexOf( value ) >= 0 ) ;
}

bool IList.Contains(
		object value )
{
return Contains( ( Transform3D ) value ) ;
}

/// <summary>
/// <para>Returns a copy of this list.</para>
/// </summary>
public Transform3DList Copy()
{
// Unlike Clone, this clones each element into a new object. The uniqueness flag is not carried
// over, so the copy starts with it off.
int n = _data.Count ;
Transform3DList list = new Transform3DList( n ) ;
Transform3D [ ] A = _data.Items ;
Transform3D [ ] B = list._data.Items ;
for ( int i = 0 ; i < n ; i++ )
	{
	// Null slots stay null in the copy, because there is nothing to clone.
	if ( A [ i ] != null )
		B [ i ] = ( Transform3D ) A [ i ].Clone() ;
	}

list._data.Count = n ;
return list ;
}

/// <summary>
/// <para>Copies the elements of this list into the given array.</para>
/// </summary>
public void CopyTo(
		Transform3D [ ] array )
{
( ( ICollection ) this ).CopyTo( array, 0 ) ;
}

/// <summary>
/// <para>Copies the elements of this list into the given array.</para>
/// </summary>
public void CopyTo(
		Transform3D [ ] array ,
		int arrayIndex )
{
( ( ICollection ) this ).CopyTo( array, arrayIndex ) ;
}

void ICollection.CopyTo(
		Array array ,
		int arrayIndex )
{
// Validation is done before Array.Copy, so a bad target throws the list's own exceptions and
// nothing is written.
_data.ValidateCopyTo( array, arrayIndex ) ;
Array.Copy( _data.Items, 0, array, arrayIndex, _data.Count ) ;
}

public ITransform3DEnumerator GetEnumerator()
{
// The enumerator keeps the current Data and count, so any change to the list after this call makes
// its next MoveNext throw.
return new Enumerator( _data );
}

IEnumerator IEnumerable.GetEnumerator()
{
return ( IEnumerator ) GetEnumerator() ;
}

public int IndexOf(
		Transform3D value )
{
int n = _data.Count ;
Transform3D [ ] A = _data.Items ;
if ( value == null )
	{
	for ( int i = 0 ; i < n ; i++ )
		{
		if ( A [ i ] == null )
			return i ;
		}
	return -1 ;
	}

for ( int i = 0 ; i < n ; i++ )
	{
	// Compares references only. Two different transforms with equal values are treated as
	// different items.
	if ( ( object ) value == ( object ) A [ i ] )
		return i ;
	}
return -1 ;
}

int IList.IndexOf(
		object value )
{
return IndexOf( ( Transform3D ) value ) ;
}

public virtual void Insert(
		int index ,
		Transform3D value )
{
int n = _data.Count ;
if ( index < 0 )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
if ( index > n )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument218" ) ;
if ( _data.IsUnique )
	_ValidateIsUnique( value ) ;
// The array is grown before shifting, so the slot at n exists for the shifted tail.
if ( n == _data.Items.Length )
	_data.EnsureCapacity( n + 1 ) ;
// Array.Copy handles overlapping ranges in the same array, so shifting right by one keeps every
// element. Inserting at n (the end) needs no shift.
if ( index < n )
	Array.Copy( _data.Items, index, _data.Items, index + 1, n - index ) ;
_data.Items [ index ] = value ;
_data.Count++ ;
}

void IList.Insert(
		int index ,
		object value )
{
Insert( index, ( Transform3D ) value ) ;
}

public static Transform3DList ReadOnly(
		Transform3DList collection )
{
if ( collection == null )
	throw new BaseArgumentNullException( "collection" ) ;

// The wrapper shares this list's Data, so later changes made through the original list show up in
// the read-only view.
return new ReadOnlyList( collection._data ) ;
}

public void Remove(
		Transform3D value )
{
int index = IndexOf( value ) ;
if ( index >= 0 )
	RemoveAt( index ) ;
}

void IList.Remove(
		object value )
{
Remove( ( Transform3D ) value ) ;
}

public virtual void RemoveAt(
		int index )
{
if ( index < 0 )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
if ( index >= _data.Count )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument187" ) ;

Data D = _data ;
int n ;
Transform3D [ ] A ;
// The count drops first, so n becomes the index of the old last item. The tail after index moves
// left by one.
n = --D.Count ;
A = _data.Items ;
if ( index < n )
	Array.Copy( A, index + 1, A, index, n - index ) ;
// Clears the slot left behind at the end so it no longer holds a reference.
A [ n ] = null ;
}

public virtual void RemoveRange(
		int index ,
		int count )
{
if ( index < 0 )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
if ( count < 0 )
	throw new BaseArgumentOutOfRangeException( "count", count, "Argument185" ) ;
if ( index + count > _data.Count )
	throw new BaseArgumentException( "count" ) ;
if ( count == 0 )
	return ;

// Example: Count 10, index 2, count 3. Count becomes 7, items 5 to 9 move into 2 to 6, and slots 7
// to 9 are then cleared.
_data.Count -= count ;
if ( index < _data.Count )
	Array.Copy( _data.Items, index + count, _data.Items, index, _data.Count - index ) ;
Array.Clear( _data.Items, _data.Count, count ) ;
}

public virtual void Reverse()
{
if ( _data.Count > 1 )
	Array.Reverse( _data.Items, 0, _data.Count ) ;
}

public virtual void Reverse(
		int index ,
		int count )
{
if ( index < 0 )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
if ( count < 0 )
	throw new BaseArgumentOutOfRangeException( "count", count, "Argument185" ) ;
if ( index + count > _data.Count )
	throw new BaseArgumentException( "count" ) ;
// A range of 0 or 1 items is already in its reversed order, so no call is made.
if ( count > 1 && _data.Count > 1 )
	Array.Reverse( _data.Items, index, count ) ;
}

public virtual void Sort()
{
// Uses the default comparer, so the elements must implement IComparable or Array.Sort throws.
if ( _data.Count > 1 )
	Array.Sort( ( Transform3D [ ] ) _data.Items, 0, _data.Count ) ;
}

public virtual void Sort(
		IComparer comparer )
{
if ( _data.Count > 1 )
	Array.Sort( _data.Items, 0, _data.Count, comparer ) ;
}

public virtual void Sort(
		int index ,
		int count ,
		IComparer comparer )
{
if ( index < 0 )
	throw new BaseArgumentOutOfRangeException( "index", index, "Argument185" ) ;
if ( count < 0 )
	throw new BaseArgumentOutOfRangeException( "count", count, "Argument185" ) ;
if ( index + count > _data.Count )
	throw new BaseArgumentException( "count" ) ;
if ( count > 1 && _data.Count > 1 )
	Array.Sort( _data.Items, index, count, comparer ) ;
}

/// <summary>
/// <para>Copies the elements of this list into a new array.</para>
/// </summary>
public Transform3D [ ] ToArray()
{
Transform3D [ ] array = new Transform3D [ _data.Count ] ;
Array.Copy( _data.Items, array, _data.Count ) ;
return array ;
}

public virtual void TrimToSize()
{
// On an empty list, SetCapacity(0) allocates DefaultCapacity slots, so trimming does not leave a
// zero-length array.
_data.SetCapacity( _data.Count ) ;
}
#endregion

#region ITransform3DList
public void CopyValuesFrom(
		Transform3DList source )
{
if ( source == null )
	throw new BaseArgumentNullException( "source" ) ;
// When the counts differ, this list is rebuilt to hold the source's references, so both lists then
// share those objects. When the counts match, values are copied into the objects already stored
// here, and the objects themselves are kept.
if ( source.Count != Count )
	{
	Clear() ;
	AddRange( source ) ;
	}
else
	{
	int i = 0 ;
	while ( i < Count )
		{
		this [ i ].CopyValuesFrom( source [ i ] ) ;
		i++ ;
		}
	}
}

public void CopyValuesTo(
	 	Transform3DList target )
{
if ( target == null )
	throw new BaseArgumentNullException( "target" ) ;
target.CopyValuesFrom( this ) ;
}
#endregion

#region Utilities
private void _AddRange(
		Transform3D [ ] array ,
		int count )
{
if ( count == 0 )
	return ;

// With uniqueness on, each incoming item is checked against the items already stored and against
// the items before it in the incoming array.
if ( _data.IsUnique )
	{
	for ( int i = 0 ; i < count ; i++ )
		{
		_ValidateIsUnique( array [ i ] ) ;
		// Checks each incoming item against the earlier incoming items. Otherwise two copies of
		// the same reference in one batch would both get past the check against the stored items.
		for ( int j = 0 ; j < i ; j++ )
			if ( ( object ) array [ j ] == ( object ) array [ i ] )
				throw new BaseNotSupportedException( "Argument225" ) ;
		}
	}

// Grows once for the whole batch rather than once per item.
if ( _data.Count + count > _data.Items.Length )
	_data.EnsureCapacity( _data.Count + count ) ;
Array.Copy( array, 0, _data.Items, _data.Count, count ) ;
_data.Count += count ;
}

private void _ValidateIsUnique()
{
Transform3D [ ] D = _data.Items ;
// Walks from the end toward index 1. If IndexOf finds an earlier position for the item at i, that
// item is stored twice. Example: items [a, b, a] give IndexOf(a) = 0 at i = 2, so the method
// throws.
for ( int i = _data.Count - 1 ; i > 0 ; i-- )
	{
	if ( IndexOf( D [ i ] ) < i )
		throw new InvalidOperationException( "Argument223" ) ;
	}
}

private void _ValidateIsUnique(
		Transform3D value )
{
if ( IndexOf( value ) >= 0 )
	throw new BaseNotSupportedException( "Argument225" ) ;
}

private void _ValidateIsUnique(
		Transform3D value ,
		int index )
{
int i = IndexOf( value ) ;
// A match at the slot being replaced is allowed, and any other match is a duplicate.
if ( i >= 0 && ( i != index ) )
	throw new BaseNotSupportedException( "Argument225" ) ;
}

#endregion

#region Classes
[ Serializable ] [ NotObfuscate ]
private sealed class Data
{
/// <summary>
/// Capacity used when a new list is created and whenever an empty array has to grow.
/// </summary>
[ NotObfuscate ] public const int
		DefaultCapacity = 16 ;

[ NotObfuscate ] public Transform3D [ ] Items ;
[ NotObfuscate ] public int Count ;
[ NotObfuscate ] public bool IsUnique ;

public Data() {}

public void ValidateCopyTo(
		Array array ,
		int arrayIndex )
{
if ( array == null )
	throw new BaseArgumentNullException( "array" ) ;
if ( array.Rank > 1 )
	throw new BaseArgumentException( "Argument216", "array" ) ;
// An empty list copied to index 0 is allowed even into a zero-length array, which the arrayIndex
// >= Length check below would otherwise reject.
if ( arrayIndex == 0 && Count == 0 )
	return ;
if ( arrayIndex < 0 )
	throw new BaseArgumentOutOfRangeException( "arrayIndex", arrayIndex, "Argument185" ) ;
if ( arrayIndex >= array.Length )
	throw new BaseArgumentException( "Argument209", "arrayIndex" ) ;
// The items must fit between arrayIndex and the end of the target array.
if ( Count > array.Length - arrayIndex )
	throw new BaseArgumentException( "Argument210", "array" ) ;
}

public void EnsureCapacity(
		int requestedSize )
{
// Doubles the current length, or starts at 16 from an empty array. If doubling is still too small,
// the requested size is used instead, as when AddRange adds many items at once.
int newSize = Items.Length == 0 ? DefaultCapacity : Items.Length * 2 ;
if ( newSize < requestedSize )
	newSize = requestedSize ;
SetCapacity( newSize ) ;
}

public void SetCapacity(
		int capacity )
{
if ( capacity == Items.Length )
	return ;

// A request for 0 gives a fresh DefaultCapacity array. The old contents are not copied, so this is
// only reached when Count is already 0.
if ( capacity == 0 )
	{
	Items = new Transform3D [ DefaultCapacity ] ;
	return ;
	}
Transform3D [ ] A = new Transform3D [ capacity ] ;
// Copies only the live items into the new array.
Array.Copy( Items, A, Count ) ;
Items = A ;
}
}

[ Serializable ]
private sealed class Enumerator : ITransform3DEnumerator, IEnumerator
{
private readonly Data _data ;
/// <summary>
/// The count seen at creation or at the last Reset, used to detect any Add or Remove made during
/// enumeration.
/// </summary>
private int _count ;
private int _index ;

internal Enumerator( Data l )
{
_data = l ;
_count = l.Count ;
_index = -1 ;
}

public Transform3D Current
{
get
	{
	// Throws before the first MoveNext and after the end. The bound is checked against the list's
	// current count.
	if ( _index < 0 || _index >= _data.Count )
		throw new InvalidOperationException( "Argument222" ) ;
	return _data.Items [ _index ] ;
	}
}

object IEnumerator.Current
{
get { return Current ; }
}

public bool MoveNext()
{
// Any change in count since the snapshot stops enumeration with an exception. A same-size
// overwrite through the indexer is not detected.
if ( _count != _data.Count )
	throw new InvalidOperationException( "Argument223" ) ;
return ( ++_index < _count ) ;
}

public void Reset()
{
_count = _data.Count ;
_index = -1 ;
}
}

/// <summary>
/// A view in which every mutating member throws. Reads go through the shared Data of the wrapped
/// list.
/// </summary>
private sealed class ReadOnlyList : Transform3DList
{
public ReadOnlyList( Data l ) : base( l ) {}

public override int Capacity
{
get { return base.Capacity ; }
set { throw new BaseNotSupportedException( "Argument229" ) ; }
}

public override bool IsFixedSize
{
get { return true ; }
}

public override bool IsReadOnly
{
get { return true ; }
}

public override bool IsUnique
{
get { return base.IsUnique ; }
set { throw new BaseNotSupportedException( "Argument229" ) ; }
}

public override Transform3D this [ int index ]
{
get { return base [ index ] ; }
set { throw new BaseNotSupportedException( "Argument229" ) ; }
}

public override int Add(
		Transform3D value )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void AddRange(
		Transform3DList collection )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void AddRange(
		Transform3D [ ] array )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void Clear()
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override object Clone()
{
// The base Clone makes an independent copy of the items, which is then wrapped again, so the clone
// is also read-only but no longer tracks the original list.
return new ReadOnlyList( ( ( Transform3DList ) base.Clone() )._data ) ;
}

public override void Insert(
		int index ,
		Transform3D value )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void RemoveAt(
		int index )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void RemoveRange(
		int index ,
		int count )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void Reverse()
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void Reverse(
		int index ,
		int count )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void Sort()
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void Sort(
		IComparer comparer )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void Sort(
		int index ,
		int count ,
		IComparer comparer )
{
throw new BaseNotSupportedException( "Argument229" ) ;
}

public override void TrimToSize()
{
throw new BaseNotSupportedException( "Argument229" ) ;
}
}
#endregion
}
}
