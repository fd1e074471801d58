/*
 * Decides what is shown by keeping exclusion lists: hidden foils, hidden object types and excluded
 * objects, so anything not listed is visible. IsObjectVisible checks an object's own foil first
 * and then its runtime type. The Set… methods add to or remove from these lists, including in bulk
 * from Application.CategoryDict or a document's selectable foils. Foils and objects are serialized
 * as GUID lists and turned back into object references only when OnDeserializationFinished
 * receives the owning Document. Until then excludedFoils stays empty after loading, so every foil
 * reads as visible.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyCore
{
    ///////////////////////////////////////////////////////////////////////////////
    [Serializable()]
    public class Visibility : ICloneable, ISerializable, IDeserializationCallback
    {
        /// <summary>
        /// Foils hidden by this instance; an object on one of these foils is hidden too, unless
        /// that foil is a BView.
        /// </summary>
        BaseObjectCollList excludedFoils; 
        /// <summary>
        /// Object types hidden by this instance; IsObjectVisible looks up the object's runtime type
        /// here.
        /// </summary>
        TypeList excludedTypes;           
        /// <summary>
        /// Excluded objects; they are only serialized by GUID and restored, and IsObjectVisible
        /// never reads this list.
        /// </summary>
        BaseObjectCollList excludedObjects;

        /// <summary>
        /// Scratch GUID lists, rebuilt in GetObjectData and read back in OnDeserializationFinished
        /// to turn GUIDs into objects.
        /// </summary>
        GuidCollList excludedFoilsGuids;
        GuidCollList excludedObjectsGuids;

        /// <summary>
        /// All three lists start empty, so every foil and type is visible until something is
        /// excluded.
        /// </summary>
        public Visibility()
        {
            excludedFoils = new BaseObjectCollList();
            excludedFoils.IsUnique = true;

            excludedTypes = new TypeList();
            excludedTypes.IsUnique = true;

            excludedObjects = new BaseObjectCollList();
            excludedObjects.IsUnique = true;
        }

        /// <summary>
        /// The lists are replaced by the results of their own Clone calls; the GUID scratch lists
        /// are not carried over, because GetObjectData rebuilds them.
        /// </summary>
        public Visibility(Visibility source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(A.UA.L(9099));
            }

            excludedFoils = (BaseObjectCollList)source.excludedFoils.Clone();
            excludedTypes = (TypeList)source.excludedTypes.Clone();
            excludedObjects = (BaseObjectCollList)source.excludedObjects.Clone();
        }

        /// <summary>
        /// Only the GUID lists are read here; excludedFoils and excludedObjects stay empty until
        /// OnDeserializationFinished resolves the GUIDs against a document.
        /// </summary>
        protected Visibility(SerializationInfo info, StreamingContext context)
        {
            excludedFoils = new BaseObjectCollList();
            excludedFoils.IsUnique = true;
            excludedFoilsGuids = (GuidCollList)info.GetValue(A.UA.L(13669), typeof(GuidCollList));

            // If the stored type list cannot be read, the error is logged and an empty list is
            // used, so loading goes on with every type visible.
            try
            {
                excludedTypes = (TypeList)info.GetValue(A.UA.L(13706), typeof(TypeList));
            }
            catch (Exception exception)
            {
                Logging.Log(this, A.UA.L(13873), exception.ToString(), LoggingType.Error);
                excludedTypes = new TypeList();
            }
            excludedObjects = new BaseObjectCollList();
            excludedObjectsGuids = (GuidCollList)info.GetValue(A.UA.L(13733), typeof(GuidCollList));
        }

        public BaseObjectCollList ExcludedFoils
        {
            get { return excludedFoils; }

            //This setter must not exist because the ownership of the coll is maintained here.
            //Setting a public instance of the coll is evil
        }

        public TypeList ExcludedBaseObjectTypes
        {
            get { return excludedTypes; }

            //This setter must not exist because the ownership of the coll is maintained here.
            //Setting a public instance of the coll is evil
        }

        /// <summary>
        /// A null foil counts as not visible; any other foil is visible unless it is in
        /// excludedFoils.
        /// </summary>
        public bool IsFoilVisible(BFoil foil)
        {
            if (foil == null)
            {
                return false;
            }

            return !excludedFoils.Contains(foil);
        }

        /// <summary>
        /// Example: an object on a hidden non-view foil gives false even if its type is allowed; an
        /// object on a BView, or with no foil, is judged by its type alone. A foil passed here is
        /// judged only by the foil list and never by type.
        /// </summary>
        public bool IsObjectVisible(BaseObject baseObject)
        {
            if (baseObject is BFoil)
            {
                return IsFoilVisible((BFoil)baseObject);
            }

            BFoil foil = baseObject.Foil;

            if (foil != null)
            {
                // A foil that is a BView is skipped, so hiding a view foil does not hide the
                // objects on it.
                if (!(foil is BView))
                {
                    if (!IsFoilVisible(foil))
                    {
                        return false;
                    }
                }
            }

            Type type = baseObject.GetType();

            return (!excludedTypes.Contains(type));
        }

        /// <summary>
        /// Rebuilds excludedTypes from every non-null type key in every TypeStringDictionary
        /// category, skipping categories that are null or of another kind; types registered in no
        /// category stay visible.
        /// </summary>
        public void SetNoTypesVisible()
        {
            excludedTypes.Clear();

            foreach (StringObjectPair pair in Application.CategoryDict)
            {
                if (pair.Value != null)
                {
                    TypeStringDictionary dic = pair.Value as TypeStringDictionary;

                    if (dic == null)
                    {
                        continue;
                    }

                    foreach (TypeStringPair typePair in dic)
                    {
                        Type type = typePair.Key;

                        if (type != null)
                        {
                            excludedTypes.Add(type);
                        }
                    }
                }
            }
        }

        public void SetAllTypesVisible()
        {
            excludedTypes.Clear();
        }

        /// <summary>
        /// Hides every foil that doc.GetSelectableFoils returns and that is a BFoil; foils it does
        /// not return stay visible. A null document throws before the list is touched.
        /// </summary>
        public void SetNoFoilsVisible(Document doc)
        {
            if (doc == null)
            {
                throw new BaseArgumentNullException(A.UA.L(3275));
            }

            excludedFoils.Clear();

            foreach (BaseObject baseObject in doc.GetSelectableFoils())
            {
                BFoil foil = baseObject as BFoil;

                if (foil != null)
                {
                    excludedFoils.Add(foil);
                }
            }
        }

        public void SetAllFoilsVisible()
        {
            excludedFoils.Clear();
        }

        /// <summary>
        /// Removes the type's single entry if present; a null or non-excluded type leaves the list
        /// as it is.
        /// </summary>
        public void SetBaseObjectTypeVisible(Type baseObjectType)
        {
            if (baseObjectType == null)
            {
                return;
            }

            int index = excludedTypes.IndexOf(baseObjectType);

            if (index >= 0)
            {
                excludedTypes.RemoveAt(index);
            }
        }

        /// <summary>
        /// True unless the type has an entry in excludedTypes.
        /// </summary>
        public bool IsBaseObjectTypeVisible(Type baseObjectType)
        {
            if (excludedTypes.IndexOf(baseObjectType) >= 0)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Adds the type only if it is missing, so repeated calls leave one entry; null is ignored.
        /// </summary>
        public void SetBaseObjectTypeInvisible(Type baseObjectType)
        {
            if (baseObjectType == null)
            {
                return;
            }

            if (excludedTypes.IndexOf(baseObjectType) < 0)
            {
                excludedTypes.Add(baseObjectType);
            }
        }

        //Switch the visibility of all types of this category
        public void SetCategoryVisible(string category)
        {
            // Removes every type of the category from the exclusions, which also shows those types
            // for any other category they belong to; an empty name or an unknown category does
            // nothing.
            if (string.IsNullOrEmpty(category))
            {
                return;
            }

            TypeStringDictionary dic = Application.CategoryDict.GetByKey(category) as TypeStringDictionary;

            if (dic != null)
            {
                foreach (TypeStringPair typePair in dic)
                {
                    Type type = typePair.Key;

                    if (type != null)
                    {
                        int index = excludedTypes.IndexOf(type);

                        if (index >= 0)
                        {
                            excludedTypes.RemoveAt(index);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds each non-null type of the category that is not yet excluded; an empty name or an
        /// unknown category does nothing.
        /// </summary>
        public void SetCategoryInvisible(string category)
        {
            if (string.IsNullOrEmpty(category))
            {
                return;
            }

            TypeStringDictionary dic = Application.CategoryDict.GetByKey(category) as TypeStringDictionary;

            if (dic != null)
            {
                foreach (TypeStringPair typePair in dic)
                {
                    Type type = typePair.Key;
                    if (type == null)
                    {
                        continue;
                    }

                    if (type != null)
                    {
                        if (excludedTypes.IndexOf(type) < 0)
                        {
                            excludedTypes.Add(type);
                        }
                    }
                }
            }

            return;
        }

        /// <summary>
        /// Takes the foil out of excludedFoils if present; null does nothing.
        /// </summary>
        public void SetFoilVisible(BFoil foil)
        {
            if (foil == null)
            {
                return;
            }

            int index = excludedFoils.IndexOf(foil);

            if (index >= 0)
            {
                excludedFoils.RemoveAt(index);
            }
        }

        /// <summary>
        /// Adds the foil only if it is missing; null does nothing.
        /// </summary>
        public void SetFoilInvisible(BFoil foil)
        {
            if (foil == null)
            {
                return;
            }

            if (excludedFoils.IndexOf(foil) < 0)
            {
                excludedFoils.Add(foil);
            }
        }

        public object Clone()
        {
            return new Visibility(this);
        }

        #region Serialization

        /// <summary>
        /// Turns the foil and object lists into GUIDs at each call, reusing the scratch lists and
        /// skipping null entries; the types are written as they are.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info,
                                          StreamingContext context)
        {
            //Clear temp caches
            if (excludedFoilsGuids == null)
            {
                excludedFoilsGuids = new GuidCollList();
            }

            excludedFoilsGuids.Clear();

            IIBaseObjectEnumerator enumerator = excludedFoils.GetEnumerator();

            while (enumerator.MoveNext())
            {
                BFoil baseObject = (BFoil)enumerator.Current;

                if (baseObject != null)
                {
                    excludedFoilsGuids.Add(baseObject.ObjectGuid);
                }
            }

            if (excludedObjectsGuids == null)
            {
                excludedObjectsGuids = new GuidCollList();
            }

            excludedObjectsGuids.Clear();

            enumerator = excludedObjects.GetEnumerator();

            while (enumerator.MoveNext())
            {
                BaseObject baseObject = (BaseObject)enumerator.Current;

                if (baseObject != null)
                {
                    excludedObjectsGuids.Add(baseObject.ObjectGuid);
                }
            }

            info.AddValue(A.UA.L(13669), excludedFoilsGuids);
            info.AddValue(A.UA.L(13706), excludedTypes);
            info.AddValue(A.UA.L(13733), excludedObjectsGuids);
            return;
        }

        /// <summary>
        /// Must get the document that owns the objects; each stored GUID is looked up there, GUIDs
        /// with no match are dropped, and only BFoil results are added. Both GUID loops add to
        /// excludedFoils.
        /// </summary>
        public virtual void OnDeserializationFinished(Document document)
        {
            if (document == null)
            {
                throw new BaseArgumentNullException(A.UA.L(3584), A.UA.L(13774));
            }

            if (excludedFoilsGuids != null)
            {
                excludedFoils.Clear();

                IGuidEnumerator enumerator = excludedFoilsGuids.GetEnumerator();

                while (enumerator.MoveNext())
                {
                    Guid guid = enumerator.Current;

                    BaseObject baseObject = document.FindBaseObjectByGuid(guid) as BaseObject;

                    if (baseObject != null)
                    {
                        if (baseObject is BFoil)
                        {
                            excludedFoils.Add(baseObject);
                        }
                    }
                }
            }

            if (excludedObjectsGuids != null)
            {
                excludedObjects.Clear();

                IGuidEnumerator enumerator = excludedObjectsGuids.GetEnumerator();

                while (enumerator.MoveNext())
                {
                    Guid guid = enumerator.Current;

                    BaseObject baseObject = document.FindBaseObjectByGuid(guid) as BaseObject;

                    if (baseObject != null)
                    {
                        if (baseObject is BFoil)
                        {
                            excludedFoils.Add(baseObject);
                        }
                    }
                }
            }

            return;
        }

        /// <summary>
        /// Marks the restored type and object lists unique again, including the empty type list
        /// from the fallback in the serialization constructor.
        /// </summary>
        public void OnDeserialization(object sender)
        {
            //Set these unique coll properties..
            if (excludedTypes != null)
            {
                excludedTypes.IsUnique = true;
            }

            if (excludedObjects != null)
            {
                excludedObjects.IsUnique = true;
            }
        }

        #endregion
    }
}
