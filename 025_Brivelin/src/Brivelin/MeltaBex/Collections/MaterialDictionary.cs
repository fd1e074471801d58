namespace Brivelin.MeltaBex.Collections
{
  using System;
  using System.Collections.Generic;

  using Brivelin.MeltaBex.Public;

  /// <include file='Documentation/Collections/MaterialList.doc.xml' path='/MaterialDictionary/Class[@name="MaterialDictionary"]/*' />
  public class MaterialDictionary : Dictionary<Guid, IMaterial>
  {
  }
}
