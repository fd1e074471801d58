/*
 * Keeps an ordered list of NcAttribute items looked up by name. Names are matched without regard
 * to case, and the first match wins. Set either updates a matching attribute in place or appends
 * the one it is given. The typed SetValue overloads turn their values into strings and go through
 * Set. The GetValue overloads convert back and return false when the name is missing or its value
 * is null. Clone and CopyValuesFrom fill a list with new attribute objects, so later edits do not
 * reach the source.
 */
namespace Brivelin.CyNcStruct
{
    using System;
    using System.Collections;
    using Brivelin.CyNcStruct.Solids;

	[Serializable]
    public class NcAttributeCollection : System.Collections.CollectionBase
    {
        #region copy

        public NcAttributeCollection Clone()
        {
            NcAttributeCollection newObj = new NcAttributeCollection();

            foreach (NcAttribute a in this)
            {
                int k = newObj.Add(a.Clone());
            }
            return newObj;
        }

        #endregion

        public NcAttributeCollection()
        {
        }

        public void SetCapacity(int i)
        {
            base.InnerList.Capacity = i;
        }

        /// <summary>
        /// Adds through List so that CollectionBase's validation and notification hooks run;
        /// returns the new index.
        /// </summary>
        public new int Add(NcAttribute obj)
        {
            return base.List.Add(obj);
        }

        /// <remarks>
        /// Ueberschreibt alle mit dem uebergebenen Nc-Base-Obj
        /// </remarks>
        public void CopyValuesFrom(NcAttributeCollection attCol)
        {
            // Clearing first makes this an exact copy of attCol. If attCol is this same
            // collection, it is emptied and stays empty.
            base.List.Clear();
            foreach (NcAttribute att in attCol)
            {
                int k = this.Add(att.Clone());
            }
        }

        /// <remarks>
        /// Ueberschreibt gleichnamige Parameter, 
        /// haengt alle ungleichnamigen am Schluss an
        /// </remarks>
		public NcAttribute Set(NcAttribute obj)
		{
            // The match ignores case, so setting "width" updates an existing "Width". The stored
            // object keeps its original name casing and is returned instead of obj.
            foreach (NcAttribute cnt in this)
			{
                if ((string.Compare(cnt.mName, obj.mName, true) == 0))
				{
                    cnt.mVal = obj.mVal == null ? null : obj.mVal.Clone() as string;
                    cnt.mIsForCompare = obj.mIsForCompare;
					return cnt;
				}
			}
            // With no match, obj itself is stored rather than a copy, so later changes to obj show
            // up in the collection.
            int k = this.Add(obj);
			return obj;
        }

        public void SetValue(string name, double val, bool isForCompare)
        {
            NcAttribute att = this.Set(new NcAttribute(name,val.ToString(), isForCompare));
        }

        public void SetValue(string name, int val, bool isForCompare)
        {
            NcAttribute att = this.Set(new NcAttribute(name, val.ToString(), isForCompare));
        }

        public void SetValue(string name, bool val, bool isForCompare)
        {
            NcAttribute att = this.Set(new NcAttribute(name, val.ToString(), isForCompare));
        }

        public void SetValue(string name, string val, bool isForCompare)
        {
            NcAttribute att = this.Set(new NcAttribute(name, val, isForCompare));
        }

        public bool GetValue(string name, ref double value)
        {
            NcAttribute att = Find(name);
            if (att == null || att.mVal == null) return false;
            value = Convert.ToDouble(att.mVal);
            return true;
        }

        public bool GetValue(string name, ref int value)
        {
            NcAttribute att = Find(name);
            if (att == null || att.mVal == null) return false;
            value = Convert.ToInt32(att.mVal);
            return true;
        }

        public bool GetValue(string name, ref bool value)
        {
            NcAttribute att = Find(name);
            if (att == null || att.mVal == null) return false;
            // Convert.ToBoolean accepts "True" and "False" in any case, which covers what the bool
            // SetValue overload writes.
            value = Convert.ToBoolean(att.mVal);
            return true;
        }

        public bool GetValue(string name, ref string value)
        {
            NcAttribute att = Find(name);
            if (att == null || att.mVal == null) return false;
            value = att.mVal;
            return true;
        }

        public bool GetValue(string name, ref string value, ref bool isForCompare)
        {
            NcAttribute att = Find(name);
            if (att == null || att.mVal == null) return false;
            value = att.mVal;
            isForCompare = att.mIsForCompare;
            return true;
        }

        public int IndexOf(NcAttribute obj)
        {
            return base.List.IndexOf(obj);
        }

        public void Remove(NcAttribute obj)
        {
            base.List.Remove(obj);
        }

        public void Insert(NcAttribute obj, int iPos)
        {
            base.List.Insert(iPos, obj);
        }

        /// <summary>
        /// The setter replaces an entry without checking its name, so duplicate names can arise;
        /// Find then returns the first one.
        /// </summary>
        public NcAttribute this[int i]
        {
            get { return (NcAttribute)base.List[i]; }
            set { base.List[i] = value; }
        }

        /// <summary>
        /// Returns null when no attribute matches.
        /// </summary>
        public NcAttribute Find(string name)
        {
            foreach (NcAttribute cnt in this)
            {
                if (string.Compare(cnt.mName, name, true) == 0)
                {
                    return cnt;
                }
            }
            return null;
        }
	} // End Collection
} // End Namespace
