/*
 * Holds descriptive metadata for a .cyg file and carries it through binary serialization: product,
 * company, links, comment, tooltip strings and a tooltip image. Each text property is a dictionary
 * keyed by LCID. Getters and setters touch only the entry for Dictionary.CurrentCultureLCID, so
 * one object can hold a value per language. GetObjectData always writes the version-3 layout,
 * while the serialization constructor uses the member count and the stored infoVersion to also
 * read the older single-string layouts, filing those strings under an LCID. The instance owns its
 * tooltip Image and releases it in Dispose.
 */
using System;
using System.Runtime.Serialization;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Globalization;
using Brivelin.PrilaZo.Globalization;

namespace Brivelin.MeltaBex.Files
{
   /// <summary>Informational object describing a .cyg file.</summary>
   [Serializable()]
   public class CygFileInfo : ISerializable, IDisposable
   {
      /// <summary>
      /// Layout version stamped by GetObjectData; the deserialization constructor switches from
      /// single strings to per-LCID dictionaries once a stream's version reaches 3.
      /// </summary>
      private const int InfoVersion = 3;

      #region Fields

      private CygObjectType objectType;
      /// <summary>
      /// Each of these dictionaries maps an LCID to one string; an absent key reads back as an
      /// empty string.
      /// </summary>
      private Dictionary<int, string> productDict = new Dictionary<int, string>();
      private Dictionary<int, string> productLinkDict = new Dictionary<int, string>();
      private Dictionary<int, string> productLinkTextDict = new Dictionary<int, string>();
      private Dictionary<int, string> companyDict = new Dictionary<int, string>();
      private Dictionary<int, string> companyLinkDict = new Dictionary<int, string>();
      private Dictionary<int, string> companyLinkTextDict = new Dictionary<int, string>();
      private Dictionary<int, string> additionalInfoDict = new Dictionary<int, string>();
      private Dictionary<int, string> commentDict = new Dictionary<int, string>();
      /// <summary>
      /// Read only from version-2 streams and never written by GetObjectData; the text getters key
      /// on Dictionary.CurrentCultureLCID, not on this value.
      /// </summary>
      private int cultureLCID;  //obsolete since version 3
      /// <summary>
      /// Version the instance was created or loaded with; GetObjectData resets it to InfoVersion
      /// before writing.
      /// </summary>
      private int infoVersion;
      private Dictionary<int, string> toolTipTitleDict = new Dictionary<int, string>();
      private Dictionary<int, string> toolTipTextDict = new Dictionary<int, string>();
      /// <summary>
      /// Owned by this instance: assigning a different image through ToolTipImage disposes the
      /// previous one, and Dispose releases the current one, so callers must not keep using an
      /// image after replacing it.
      /// </summary>
      private Image toolTipImage;

      /// <summary>
      /// Marks that Dispose(bool) has run; later calls skip the release step.
      /// </summary>
      private bool disposed;  

      #endregion

      /// <summary>Creates a new instance of CygFileInfo</summary>
      public CygFileInfo()
         : this(CygObjectType.NotSpecified)
      {
         // Runs after the chained constructor, so only the parameterless constructor records the
         // current culture; the objectType constructor leaves cultureLCID at 0.
         this.cultureLCID = System.Globalization.CultureInfo.CurrentCulture.LCID;
      }

      /// <summary>Creates a new instance of CygFileInfo with a certain object type</summary>
      /// <param name="objectType">The object type of currently loaded object</param>
      public CygFileInfo(CygObjectType objectType)
      {
         this.objectType = objectType;
         this.infoVersion = InfoVersion;
         this.toolTipImage = null;
      }

      /// <summary>Initializes an instance of CygFileInfo</summary>
      /// <param name="info">Serialized data</param>
      /// <param name="context">Deserialization context</param>
      protected CygFileInfo(SerializationInfo info, StreamingContext context)
      {
         // objectType is present in every layout, so it is read unconditionally.
         this.objectType = (CygObjectType)info.GetValue("objectType", typeof(CygObjectType));
         this.infoVersion = 0;
         // A stream holding only objectType and the eight single strings read below has exactly
         // nine members, so nine or fewer means there is no infoVersion entry. The try/catch also
         // treats an unreadable entry as missing, which leaves infoVersion at 0.
         bool foundInfoVersion = info.MemberCount > 9;
         if (foundInfoVersion)
         {
            try
            {
               this.infoVersion = info.GetInt32("infoVersion");
            }
            catch { foundInfoVersion = false; }
         }
         // Only version 2 stored a culture; versions 0, 1 and 3 all get the fixed fallback 1031.
         if (foundInfoVersion && this.infoVersion == 2)
         {
            this.cultureLCID = info.GetInt32("cultureLCID");
         }
         else
         {
            this.cultureLCID = 1031; //german
         }
         // Versions 1 and 2 stored the tooltip title and text as single strings, and these are
         // filed under cultureLCID. A version-1 stream therefore puts them under 1031, and the
         // getters return empty unless Dictionary.CurrentCultureLCID matches. Version 0 has no
         // image at all.
         if (foundInfoVersion && this.infoVersion >= 1)
         {
            this.toolTipImage = (Image)info.GetValue("toolTipImage", typeof(Image));
            if (infoVersion < 3)
            {
               toolTipTitleDict.Add(this.cultureLCID, info.GetString("toolTipTitle"));
               toolTipTextDict.Add(this.cultureLCID, info.GetString("toolTipText"));
            }
         }
         else
         {
            this.toolTipImage = null;
         }
         // This branch also covers streams without a version (infoVersion 0). Unlike the tooltip
         // strings, these strings are filed under Dictionary.CurrentCultureLCID at load time, so
         // they appear in whatever language is active when the file is opened.
         if (infoVersion < 3)
         {
            string val;
            val = info.GetString("product");
            // Null or empty strings are skipped; the getter returns string.Empty for a missing key
            // anyway, so no empty entries are created.
            if (!string.IsNullOrEmpty(val))
               productDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("productLink");
            if (!string.IsNullOrEmpty(val))
               productLinkDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("productLinkText");
            if (!string.IsNullOrEmpty(val))
               productLinkTextDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("company");
            if (!string.IsNullOrEmpty(val))
               companyDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("companyLink");
            if (!string.IsNullOrEmpty(val))
               companyLinkDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("companyLinkText");
            if (!string.IsNullOrEmpty(val))
               companyLinkTextDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("additionalInfo");
            if (!string.IsNullOrEmpty(val))
               additionalInfoDict.Add(Dictionary.CurrentCultureLCID, val);
            val = info.GetString("comment");
            if (!string.IsNullOrEmpty(val))
               commentDict.Add(Dictionary.CurrentCultureLCID, val);
         }
         else
         {
            // Version 3 replaces the freshly initialized dictionaries with the serialized ones,
            // including both tooltip dictionaries.
            productDict = (Dictionary<int, string>)info.GetValue("productDict", typeof(Dictionary<int, string>));
            productLinkDict = (Dictionary<int, string>)info.GetValue("productLinkDict", typeof(Dictionary<int, string>));
            productLinkTextDict = (Dictionary<int, string>)info.GetValue("productLinkTextDict", typeof(Dictionary<int, string>));
            companyDict = (Dictionary<int, string>)info.GetValue("companyDict", typeof(Dictionary<int, string>));
            companyLinkDict = (Dictionary<int, string>)info.GetValue("companyLinkDict", typeof(Dictionary<int, string>));
            companyLinkTextDict = (Dictionary<int, string>)info.GetValue("companyLinkTextDict", typeof(Dictionary<int, string>));
            additionalInfoDict = (Dictionary<int, string>)info.GetValue("additionalInfoDict", typeof(Dictionary<int, string>));
            commentDict = (Dictionary<int, string>)info.GetValue("commentDict", typeof(Dictionary<int, string>));
            toolTipTitleDict = (Dictionary<int, string>)info.GetValue("toolTipTitleDict", typeof(Dictionary<int, string>));
            toolTipTextDict = (Dictionary<int, string>)info.GetValue("toolTipTextDict", typeof(Dictionary<int, string>));
         }
      }
      /// <summary>
      /// Looks up only the current LCID, with no fallback to another culture; a missing key and a
      /// stored null both come back as string.Empty.
      /// </summary>
      private string GetForCurrentCulture(Dictionary<int, string> d)
      {
         string s;
         d.TryGetValue(Dictionary.CurrentCultureLCID, out s);
         return s ?? string.Empty;
      }
      /// <summary>
      /// Replaces only the entry for the current LCID and leaves other languages untouched. For
      /// example, with current LCID L and contents {L:"A", M:"C"}, setting "B" gives {L:"B",
      /// M:"C"}. A null value is stored as is and reads back as empty.
      /// </summary>
      private void SetForCurrentCulture(Dictionary<int, string> d, string s)
      {
         // Remove does nothing when the key is absent, so the following Add never throws on a
         // duplicate key.
         d.Remove(Dictionary.CurrentCultureLCID);
         d.Add(Dictionary.CurrentCultureLCID, s);
      }

      #region Properties

      /// <summary>Object type of the .cyg object</summary>
      public CygObjectType ObjectType
      {
         get { return objectType; }
         set { objectType = value; }
      }

      /// <summary>Specifies the product, where the .cyg file fits</summary>
      public string Product { get { return GetForCurrentCulture(productDict); } set { SetForCurrentCulture(productDict, value); } }

      /// <summary>An URL pointing to the product's name</summary>
      public string ProductLink { get { return GetForCurrentCulture(productLinkDict); } set { SetForCurrentCulture(productLinkDict, value); } }

      /// <summary>A text describing the link provided in ProductLink</summary>
      public string ProductLinkText { get { return GetForCurrentCulture(productLinkTextDict); } set { SetForCurrentCulture(productLinkTextDict, value); } }

      /// <summary>Contains the company, the author of this file works for</summary>
      public string Company { get { return GetForCurrentCulture(companyDict); } set { SetForCurrentCulture(companyDict, value); } }

      /// <summary>An URL pointing to the company of the author or creator for this .cyg file</summary>
      public string CompanyLink { get { return GetForCurrentCulture(companyLinkDict); } set { SetForCurrentCulture(companyLinkDict, value); } }

      /// <summary>A text describing the link provided in CompanyLink</summary>
      public string CompanyLinkText { get { return GetForCurrentCulture(companyLinkTextDict); } set { SetForCurrentCulture(companyLinkTextDict, value); } }

      /// <summary>Additional information about the product</summary>
      public string AdditionalInfo { get { return GetForCurrentCulture(additionalInfoDict); } set { SetForCurrentCulture(additionalInfoDict, value); } }

      /// <summary>Optional comment about the file, often useful when the .cyg is part of purchasable files</summary>
      public string Comment { get { return GetForCurrentCulture(commentDict); } set { SetForCurrentCulture(commentDict, value); } }

      /// <summary>ToolTip title for the CyFace control, used to offer .cyg files</summary>
      public string ToolTipTitle { get { return GetForCurrentCulture(toolTipTitleDict); } set { SetForCurrentCulture(toolTipTitleDict, value); } }

      /// <summary>ToolTip text for the CyFace control, used to offer .cyg files</summary>
      public string ToolTipText { get { return GetForCurrentCulture(toolTipTextDict); } set { SetForCurrentCulture(toolTipTextDict, value); } }

      /// <summary>ToolTip image for the CyFace control, used to offer .cyg files</summary>
      public Image ToolTipImage { get { return toolTipImage; } set { if (toolTipImage != null && toolTipImage != value) toolTipImage.Dispose(); toolTipImage = value; } }

      /// <summary>Culture Locale ID (LCID), which specifies the language of ToolTipTitle and ToolTipText</summary>
      public int CultureLCID { get { return cultureLCID; } set { cultureLCID = value; } }
      #endregion

      /// <summary>
      /// With disposing true the tooltip image is released and the field cleared; with false no
      /// managed object is touched.
      /// </summary>
      protected virtual void Dispose(bool disposing)
      {
         if (!this.disposed)
         {
            if (disposing)
            {
               if (toolTipImage != null)
               {
                  toolTipImage.Dispose();
                  toolTipImage = null;
               }
            }
         }
         // Set even when disposing is false, so a later Dispose(true) no longer releases the
         // image.
         this.disposed = true;
      }
      /// <summary>
      /// Properties stay usable after this call; ToolTipImage then returns null.
      /// </summary>
      public void Dispose() { this.Dispose(true); }

      #region GetObjectData
      /// <summary>Serializes a CygFileInfo</summary>
      /// <param name="info">The information, required for serialization</param>
      /// <param name="context">Serialization context, may be null</param>
      public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
      {
         // Stamping the current version means every saved stream is read back through the
         // dictionary branch. The thirteen values written below also pass the member-count check
         // in the deserialization constructor.
         this.infoVersion = InfoVersion;
         info.AddValue("objectType", this.objectType);
         info.AddValue("productDict", this.productDict);
         info.AddValue("productLinkDict", this.productLinkDict);
         info.AddValue("productLinkTextDict", this.productLinkTextDict);
         info.AddValue("companyDict", this.companyDict);
         info.AddValue("companyLinkDict", this.companyLinkDict);
         info.AddValue("companyLinkTextDict", this.companyLinkTextDict);
         info.AddValue("additionalInfoDict", this.additionalInfoDict);
         info.AddValue("commentDict", this.commentDict);
         info.AddValue("infoVersion", this.infoVersion);
         info.AddValue("toolTipTitleDict", this.toolTipTitleDict);
         info.AddValue("toolTipTextDict", this.toolTipTextDict);
         // May be null; the version-3 reader reads it back with GetValue and a cast, so a missing
         // image round-trips as null.
         info.AddValue("toolTipImage", this.toolTipImage);
      }
      #endregion

   }
}
