/*
 * Keeps a growable list of BaseWall elements in an array plus a count, with List-style add,
 * insert, remove, search, sort and copy operations and an optional rule that rejects repeated
 * elements (compared with ==). All list state lives in one shared Data object, so a list, the
 * read-only wrappers made from it by ReadOnly, and its enumerators all see the same items and
 * count. Growth goes through Data.Reserve, which doubles the array or jumps straight to the needed
 * size. When IsUnique is on, every path that stores an element checks it through one of the
 * CheckUnique overloads before changing anything.
 */
using System;
using System.Collections;
using NineRays.Obfuscator;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;
namespace Brivelin.CyAEC.Collections{/// <summary>特定要素のコレクションクラス。</summary>
/// <summary>
/// Public list type; its only instance field is the Data reference, so every member reads and
/// writes that shared Data.
/// </summary>
[Serializable]
public class BaseWallList:IBaseWallList,IBaseWallCollection,IList,ICollection,IEnumerable,ICloneable{sealed class ReadOnlyList:BaseWallList{public ReadOnlyList(Data data):base(data){}
/// <summary>
/// ReadOnlyList wraps the Data of another list without copying it, so later changes made through
/// the original list show through this wrapper; each mutating member throws NotSupportedException
/// instead.
/// </summary>
public override int Capacity{get{return base.Capacity;}set{throw new NotSupportedException(A.PP.L(88478));}}
public override bool IsFixedSize{get{return true;}}
public override bool IsReadOnly{get{return true;}}
public override bool IsUnique{get{return base.IsUnique;}set{throw new NotSupportedException(A.PP.L(88478));}}
public override BaseWall this[int index]{get{return base[index];}set{throw new NotSupportedException(A.PP.L(88478));}}
public override int Add(BaseWall value){throw new NotSupportedException(A.PP.L(88478));}
public override void AddRange(BaseWallList collection){throw new NotSupportedException(A.PP.L(88478));}
public override void AddRange(BaseWall[] array){throw new NotSupportedException(A.PP.L(88478));}
public override void Clear(){throw new NotSupportedException(A.PP.L(88478));}
public override object Clone(){return new ReadOnlyList(((BaseWallList)base.Clone())._data);}
public override void Insert(int index,BaseWall value){throw new NotSupportedException(A.PP.L(88478));}
public override void RemoveAt(int index){throw new NotSupportedException(A.PP.L(88478));}
public override void RemoveRange(int index,int count){throw new NotSupportedException(A.PP.L(88478));}
public override void Reverse(){throw new NotSupportedException(A.PP.L(88478));}
public override void Reverse(int index,int count){throw new NotSupportedException(A.PP.L(88478));}
public override void Sort(){throw new NotSupportedException(A.PP.L(88478));}
public override void Sort(IComparer comparer){throw new NotSupportedException(A.PP.L(88478));}
public override void Sort(int index,int count,IComparer comparer){throw new NotSupportedException(A.PP.L(88478));}
public override void TrimToSize(){throw new NotSupportedException(A.PP.L(88478));}
}
/// <summary>
/// Holds the backing array, the number of used slots and the uniqueness flag; slots at Count and
/// beyond hold no live elements.
/// </summary>
[Serializable][NotObfuscate]sealed class Data{[NotObfuscate]public const int DefaultCapacity=16;
[NotObfuscate]public BaseWall[] Items;
[NotObfuscate]public int Count;
[NotObfuscate]public bool IsUnique;
public Data(){}
/// <summary>
/// Only validates the target; the caller does the actual Array.Copy afterwards. An empty list
/// copied to index 0 returns before the index and length checks, so even a zero-length array is
/// accepted.
/// </summary>
public void CopyTo(Array array,int arrayIndex){if(array==null){throw new BaseArgumentNullException(A.PP.L(56122));}if(array.Rank>1){throw new ArgumentException(A.PP.L(88004),A.PP.L(56122));}if(arrayIndex==0&&Count==0){return;//確保されていなくても問題なし
}if(arrayIndex<0){throw new BaseArgumentOutOfRangeException(A.PP.L(88077),arrayIndex,A.PP.L(55977));}if(arrayIndex>=array.Length){throw new ArgumentException(A.PP.L(88098),A.PP.L(88077));}if(Count>array.Length-arrayIndex){throw new ArgumentException(A.PP.L(88179),A.PP.L(56122));}}
/// <summary>
/// Example: a full 16-slot array growing for one more element becomes 32 slots; adding 40 elements
/// to 10 existing in 16 slots asks for 50, and because 32 &lt; 50 the array becomes 50 slots; a
/// 0-length array starts at 16.
/// </summary>
public void Reserve(int additionalCount){int newCapacity=Items.Length==0?DefaultCapacity:Items.Length*2;if(newCapacity<additionalCount){newCapacity=additionalCount;}SetCapacity(newCapacity);}
/// <summary>
/// Asking for 0 slots allocates DefaultCapacity slots instead, so TrimToSize or Capacity = 0 on an
/// empty list leaves Capacity at 16; otherwise the first Count items are copied into an exact-size
/// array.
/// </summary>
public void SetCapacity(int newCapacity){if(newCapacity==Items.Length){return;}if(newCapacity==0){Items=new BaseWall[DefaultCapacity];return;}BaseWall[] tempItems=new BaseWall[newCapacity];Array.Copy(Items,tempItems,Count);Items=tempItems;}
}
/// <summary>
/// Iterates over the shared Data directly rather than over a snapshot of the items.
/// </summary>
[Serializable]private sealed class Enumerator:IBaseWallEnumerator,IEnumerator{private readonly Data _data;
private int _count;
private int _index;
internal Enumerator(Data data){_data=data;
_count=data.Count;
_index=-1;}
/// <summary>
/// Valid only after MoveNext has returned true; before the first MoveNext or past the end this
/// throws.
/// </summary>
public BaseWall Current{get{if(_index<0||_index>=_data.Count){throw new InvalidOperationException(A.PP.L(88286));}return _data.Items[_index];}}
object IEnumerator.Current{get{return Current;}}
/// <summary>
/// Compares the count captured at creation or Reset with the live count, so adds and removes during
/// iteration throw here, while replacing or reordering elements without a count change goes
/// undetected.
/// </summary>
public bool MoveNext(){if(_count!=_data.Count){throw new InvalidOperationException(A.PP.L(88371));}return++_index<_count;}
public void Reset(){_count=_data.Count;
_index=-1;}
}
/// <summary>
/// Shared with any ReadOnlyList wrappers and enumerators made from this list; it is also what
/// SyncRoot returns, so they lock on the same object.
/// </summary>
[NotObfuscate]private readonly Data _data;
/// <summary>
/// Used by ReadOnlyList to attach to an existing Data instead of creating a new one.
/// </summary>
private BaseWallList(Data data){_data=data;}
/// <summary>特定要素リストクラスの新しいインスタンスを初期化します。</summary>
public BaseWallList(){_data=new Data();
_data.Items=new BaseWall[Data.DefaultCapacity];}
/// <summary>指定された容量を持つ特定要素リストクラスの新しいインスタンスを初期化します。</summary>
public BaseWallList(int capacity){if(capacity<0){throw new BaseArgumentOutOfRangeException(A.PP.L(56488),capacity,A.PP.L(55977));}_data=new Data();
// A capacity of 0 gives a 0-length array; the first Add then grows it to DefaultCapacity through
// Reserve.
_data.Items=new BaseWall[capacity];}
/// <summary>指定したコレクションの要素を含む特定要素リストクラスの新しいインスタンスを初期化します。</summary>
public BaseWallList(BaseWallList collection){if(collection==null){throw new BaseArgumentNullException(A.PP.L(56101));}_data=new Data();
// Sized to the source count exactly, so the AddRange below never has to grow the array.
_data.Items=new BaseWall[collection.Count];
AddRange(collection._data.Items,collection.Count);}
/// <summary>指定した配列の要素を含む特定要素リストクラスの新しいインスタンスを初期化します。</summary>
public BaseWallList(BaseWall[] array){if(array==null){throw new BaseArgumentNullException(A.PP.L(56122));}_data=new Data();
_data.Items=new BaseWall[array.Length];
AddRange(array,array.Length);}
/// <summary>特定要素リストが格納できる要素の総数を取得または設定します。</summary>
public virtual int Capacity{get{return _data.Items.Length;}set{if(value<_data.Count){throw new BaseArgumentOutOfRangeException(A.PP.L(55884),value,A.PP.L(55901));}_data.SetCapacity(value);}}
/// <summary>特定要素リストに格納されている有効な要素数を取得します。</summary>
public int Count{get{return _data.Count;}}
/// <summary>特定要素リストが固定長であるかどうかを示す値を取得します。</summary>
public virtual bool IsFixedSize{get{return false;}}
/// <summary>特定要素リストが読み取り専用であるかどうかを示す値を取得します。</summary>
public virtual bool IsReadOnly{get{return false;}}
/// <summary>特定要素リストへのアクセスが同期されているかどうかを示す値を取得します。常にfalseを示します。</summary>
public bool IsSynchronized{get{return false;}}
/// <summary>特定要素リストに重複要素を格納するかどうか値を取得および設定します。</summary>
public virtual bool IsUnique{get{return _data.IsUnique;}set{if(value==_data.IsUnique){return;}if(value){CheckUnique();
}_data.IsUnique=value;}}
/// <summary>指定したインデックス位置の特定要素を取得または設定します。</summary>
public virtual BaseWall this[int index]{get{if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(index>=_data.Count){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56034));}return _data.Items[index];}set{if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(index>=_data.Count){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56034));}if(_data.IsUnique){CheckUnique(value,index);
}_data.Items[index]=value;}}
/// <summary>
/// The cast throws InvalidCastException for values that are not BaseWall; a null passes through as
/// a null element.
/// </summary>
object IList.this[int index]{get{return this[index];}set{this[index]=(BaseWall)value;}}
/// <summary>特定要素リストを格納するオブジェクトを同期させるために使用できるオブジェクトを取得します。</summary>
public object SyncRoot{get{return _data;}}
/// <summary>特定要素を特定要素リストの末尾に追加します。</summary>
public virtual int Add(BaseWall value){if(_data.IsUnique){CheckUnique(value);
}int insertionPosition=_data.Count;
// Grows only when every slot is in use.
if(insertionPosition==_data.Items.Length){_data.Reserve(insertionPosition+1);
}_data.Items[insertionPosition]=value;
// The post-increment returns the old count, which is the index where the element was stored.
return _data.Count++;}
int IList.Add(object value){return Add((BaseWall)value);}
/// <summary>指定したインスタンスが示す特定要素リストの内容を特定要素リストの末尾に追加します。</summary>
public virtual void AddRange(BaseWallList collection){if(collection==null){throw new BaseArgumentNullException(A.PP.L(56101));}AddRange(collection._data.Items,collection.Count);}
/// <summary>指定した配列に格納されている要素を特定要素リストの末尾に追加します。</summary>
public virtual void AddRange(BaseWall[] array){if(array==null){throw new BaseArgumentNullException(A.PP.L(56122));}AddRange(array,array.Length);}
/// <summary>特定要素リスト、または特定要素リストの範囲を検索し、指定したインデックス位置をゼロから始まるインデックスの配列として返します。</summary>
public int BinarySearch(BaseWall value,IComparer comparer){return Array.BinarySearch(_data.Items,0,_data.Count,value,comparer);
}
/// <summary>特定要素リスト、または特定要素リストの範囲を検索し、指定したインデックス位置をゼロから始まるインデックスの配列として返します。</summary>
public int BinarySearch(int index,int count,BaseWall value,IComparer comparer){if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(count<0){throw new BaseArgumentOutOfRangeException(A.PP.L(56133),count,A.PP.L(55977));}if(index+count>_data.Count){throw new ArgumentException(A.PP.L(56144));}return Array.BinarySearch(_data.Items,index,count,value,comparer);
}
/// <summary>特定要素リストから全ての要素を削除します。</summary>
public virtual void Clear(){if(_data.Count==0){return;//削除されていなくても問題なし
}Array.Clear(_data.Items,0,_data.Count);
// Used slots were nulled above so the list no longer holds references to them; the array keeps its
// size.
_data.Count=0;}
/// <summary>特定要素リストの複製を作成します。</summary>
public virtual object Clone(){BaseWallList c=new BaseWallList(_data.Count);
Array.Copy(_data.Items,0,c._data.Items,0,_data.Count);
c._data.Count=_data.Count;
// Copied directly without rechecking, since the source elements already satisfied the rule.
c._data.IsUnique=_data.IsUnique;
return c;}
/// <summary>特定要素リストに、指定した要素が含まれているかどうかを判断します。</summary>
public bool Contains(BaseWall value){return(IndexOf(value)>=0);
}
/// <summary>
/// The cast throws for values that are not BaseWall.
/// </summary>
bool IList.Contains(object value){return(Contains((BaseWall)value));
}
/// <summary>特定要素リストから各要素を複製したディープコピーを作成します。</summary>
public BaseWallList Copy(){int originalCount=_data.Count;
BaseWallList c=new BaseWallList(originalCount);
BaseWall[] origItems=_data.Items;
BaseWall[] newItems=c._data.Items;
// Null entries stay null in the copy.
for(int i=0;i<originalCount;i++){if(origItems[i]!=null){newItems[i]=(BaseWall)((BaseObject)origItems[i]).Clone();}}
c._data.Count=originalCount;
return c;}
/// <summary>特定要素リストの内容を指定した配列にコピーします。</summary>
public void CopyTo(BaseWall[] array){CopyTo(array,0);}
/// <summary>特定要素リストの内容を指定した配列にコピーします。</summary>
public void CopyTo(BaseWall[] array,int arrayIndex){((ICollection)this).CopyTo(array,arrayIndex);
}
/// <summary>
/// Validation runs before copying, so an invalid target throws with nothing written to it.
/// </summary>
void ICollection.CopyTo(Array array,int arrayIndex){_data.CopyTo(array,arrayIndex);
// An array of the wrong element type makes Array.Copy throw here.
Array.Copy(_data.Items,0,array,arrayIndex,_data.Count);
}
/// <summary>IBaseWallEnumerator 型の列挙子を用いて、特定要素リスト上を反復処理できるようにします。</summary>
public IBaseWallEnumerator GetEnumerator(){return new Enumerator(_data);
}
/// <summary>
/// Returns the same Enumerator the typed overload builds.
/// </summary>
IEnumerator IEnumerable.GetEnumerator(){return(IEnumerator)GetEnumerator();
}
/// <summary>特定要素リストの先頭から検索して、指定した要素が特定要素リスト内で最初に出現する場所のインデックスを返します。</summary>
public int IndexOf(BaseWall value){int n=_data.Count;
BaseWall[] items=_data.Items;
// Null gets its own loop so a null entry can be found.
if(value==null){for(int i=0;i<n;i++){if(items[i]==null){return i;}}
return-1;}
for(int i=0;i<n;i++){if(value==items[i]){return i;}}
return-1;}
int IList.IndexOf(object value){return IndexOf((BaseWall)value);
}
/// <summary>指定したインデックス位置に、要素を挿入します。</summary>
public virtual void Insert(int index,BaseWall value){int n=_data.Count;
// Uniqueness is checked against the whole list before anything shifts, so a failure leaves the
// list as it was.
if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(index>n){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56231));}if(_data.IsUnique){CheckUnique(value);
}if(n==_data.Items.Length){_data.Reserve(n+1);
}if(index<n){Array.Copy(_data.Items,index,_data.Items,index+1,n-index);
}_data.Items[index]=value;
_data.Count++;}
/// <summary>
/// The cast throws for values that are not BaseWall.
/// </summary>
void IList.Insert(int index,object value){Insert(index,(BaseWall)value);}
/// <summary>指定したリストから、値が指定した特定要素リストのラッパーを返します。</summary>
public static BaseWallList ReadOnly(BaseWallList collection){if(collection==null){throw new BaseArgumentNullException(A.PP.L(56101));}return new ReadOnlyList(collection._data);
}
/// <summary>特定要素リスト内の要素が最初に出現する位置を削除します。</summary>
public void Remove(BaseWall value){int index=IndexOf(value);
if(index>=0){RemoveAt(index);}}
void IList.Remove(object value){Remove((BaseWall)value);}
/// <summary>特定要素リストの、指定したインデックス位置にある要素を削除します。</summary>
public virtual void RemoveAt(int index){if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(index>=_data.Count){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56034));}Data d=_data;
int n;
BaseWall[] items;
// Count is lowered before the shift, so n is both the number of items after removal and the index
// of the slot that becomes free.
n=--d.Count;
items=_data.Items;
// Nothing needs shifting when the last item is removed.
if(index<n){Array.Copy(items,index+1,items,index,n-index);
}items[n]=null;}
/// <summary>指定した範囲内の要素を、特定要素リストから削除します。</summary>
public virtual void RemoveRange(int index,int count){if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(count<0){throw new BaseArgumentOutOfRangeException(A.PP.L(56133),count,A.PP.L(55977));}if(index+count>_data.Count){throw new ArgumentException(A.PP.L(56144));}if(count==0){return;//削除されていなくても問題なし
}_data.Count-=count;
// Example: Count 10, RemoveRange(2, 3) sets Count to 7, moves items 5..9 down to 2..6, then clears
// slots 7..9.
if(index<_data.Count){Array.Copy(_data.Items,index+count,_data.Items,index,_data.Count-index);
}Array.Clear(_data.Items,_data.Count,count);}
/// <summary>特定要素リスト全体の要素の順序を反転します。</summary>
public virtual void Reverse(){if(_data.Count>1){Array.Reverse(_data.Items,0,_data.Count);
}}
/// <summary>指定した範囲の要素の順序を反転します。</summary>
public virtual void Reverse(int index,int count){if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(count<0){throw new BaseArgumentOutOfRangeException(A.PP.L(56133),count,A.PP.L(55977));}if(index+count>_data.Count){throw new ArgumentException(A.PP.L(56144));}if(count>1&&_data.Count>1){Array.Reverse(_data.Items,index,count);
}}
/// <summary>特定要素リスト内に含まれる要素を、要素の型に基づいて、IComparable ジェネリックインターフェイスで定義されている方法を使用して並べ替えます。</summary>
public virtual void Sort(){if(_data.Count>1){Array.Sort(_data.Items,0,_data.Count);
}}
/// <summary>指定された比較インターフェイスを使用して、特定要素リスト、または特定要素リストの範囲内に含まれる要素を並べ替えます。</summary>
public virtual void Sort(IComparer comparer){if(_data.Count>1){Array.Sort(_data.Items,0,_data.Count,comparer);
}}
/// <summary>指定した比較インターフェイスを使用して、指定した範囲の要素の順序を並べ替えます。</summary>
public virtual void Sort(int index,int count,IComparer comparer){if(index<0){throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));}if(count<0){throw new BaseArgumentOutOfRangeException(A.PP.L(56133),count,A.PP.L(55977));}if(index+count>_data.Count){throw new ArgumentException(A.PP.L(56144));}if(count>1&&_data.Count>1){Array.Sort(_data.Items,index,count,comparer);
}}
/// <summary>ローカル配列上に特定要素リストの格納内容をコピーします。</summary>
public BaseWall[] ToArray(){BaseWall[] array=new BaseWall[_data.Count];
// The result is exactly Count long and does not share the backing array.
Array.Copy(_data.Items,array,_data.Count);
return array;}
/// <summary>特定要素リスト内の要素を格納するために現在割り当てられているメモリを、実際に格納されている要素の容量に設定します。</summary>
public virtual void TrimToSize(){_data.SetCapacity(_data.Count);
}
/// <summary>
/// Shared by the constructors and public AddRange overloads; count says how many leading entries of
/// the array to take, which lets a source list pass its backing array without the unused tail.
/// </summary>
private void AddRange(BaseWall[] array,int count){if(count==0){return;//追加されていなくても問題なし
}if(_data.IsUnique){for(int i=0;i<count;i++){CheckUnique(array[i]);for(int j=0;j<i;j++){if(array[i]==array[j]){throw new NotSupportedException(A.PP.L(56381));}}
}}if(_data.Count+count>_data.Items.Length){_data.Reserve(_data.Count+count);
}Array.Copy(array,0,_data.Items,_data.Count,count);
// All uniqueness checks above run before any element is copied, so a duplicate either already in
// the list or repeated inside the incoming range throws with the list unchanged.
_data.Count+=count;}
/// <summary>
/// Runs when IsUnique is turned on; turning it off skips every check. Walking down from the last
/// item, an element whose first match is at a lower index has an earlier duplicate; slot 0 is never
/// checked because it has nothing before it.
/// </summary>
private void CheckUnique(){BaseWall[] items=_data.Items;
// Example: items [a, b, a] gives IndexOf(a) = 0 < 2 at i = 2, so this throws and IsUnique stays
// false.
for(int i=_data.Count-1;i>0;i--){if(IndexOf(items[i])<i){throw new InvalidOperationException(A.PP.L(56290));}}
}
/// <summary>
/// Used before adding or inserting: any existing equal element, null included, causes the
/// rejection.
/// </summary>
private void CheckUnique(BaseWall value){if(IndexOf(value)>=0){throw new NotSupportedException(A.PP.L(56381));}}
/// <summary>
/// Used by the indexer setter: assigning an element back to its own slot passes, but a match at any
/// other index throws.
/// </summary>
private void CheckUnique(BaseWall value,int indexOfValue){int i=IndexOf(value);
if(i>=0){if(i!=indexOfValue){throw new NotSupportedException(A.PP.L(56381));}}}
}
}
