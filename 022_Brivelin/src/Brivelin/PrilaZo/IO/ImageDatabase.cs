namespace Brivelin.PrilaZo.IO
{
	#region Using Directives

	using System;
	using System.Collections.Generic;
	using System.Runtime.Serialization;

	using Brivelin.PrilaZo.Collections;
	using Brivelin.PrilaZo.Globalization;

    #endregion

    /// <summary>
	/// A collection of ImageData members that comprise a database of insertable images.
	/// </summary>
    [Serializable()]
    public class ImageDatabase : BaseSortedDictionary<string,ImageData>, IDeserializationCallback
    {
        #region Constants

        /// <summary>
        /// The current version of the image database data.
        /// </summary>
        private const int CurrentDataVersion = 10;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructs a ImageDatabase object.
        /// </summary>
        public ImageDatabase()
        {
            this.DataVersion = ImageDatabase.CurrentDataVersion;
        }

		/// <summary>
		/// Constructs a ImageDatabase object given another one as a source.
		/// </summary>
		/// <param name="source">The image database to copy.</param>
		public ImageDatabase(ImageDatabase source) : base (source) {}

		/// <summary>
		/// Constructs a ImageDatabase object given a serialization stream.
		/// </summary>
		/// <param name="info">SerializationInfo instance.</param>
		/// <param name="context">StreamingContext.</param>
		protected ImageDatabase(SerializationInfo info, StreamingContext context) : base (info, context) {}

        #endregion

        #region Overloaded Object Members

        /// <summary>
        /// Returns a copy of this instance.
        /// </summary>
        /// <returns>Object</returns>
        public override Object Clone()
        {
            return new ImageDatabase(this);
        }

        #endregion

		#region Overloaded ISerializable Interface Implementation

		/// <summary>
		/// Writes a serialization stream.
		/// </summary>
		/// <param name="info">SerializationInfo instance.</param>
		/// <param name="context">StreamingContext.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
			this.DataVersion = ImageDatabase.CurrentDataVersion;

			base.GetObjectData(info, context);
        }

		#endregion

		#region IDeserializationCallback Interface Implementation

		/// <summary>
		/// Runs when the entire object graph has been deserialized.
		/// </summary>
		/// <param name="sender">Sender.</param>
		public void OnDeserialization(Object sender)
		{
			if (this.DataVersion < ImageDatabase.CurrentDataVersion)
			{
				ImageDatabase oldDB = new ImageDatabase((ImageDatabase)this);
				this.Clear();

				using (SortedDictionary<string,ImageData>.Enumerator en = oldDB.GetEnumerator())
				{
					while (en.MoveNext())
					{
						KeyValuePair<string,ImageData> kv = en.Current;

						try
						{
							string key = kv.Key.ToLower();
							this.Add(key, kv.Value);
						}
						catch (Exception ex)
						{
							Logging.Log(this, 15755.L(), ex, LoggingType.ExceptionCaught);
						}
					}
				}
			}
		}

		#endregion

		#region ImageDatabase Functions

		/// <summary>
		/// Returns a boolean value indicating whether or not the database contains an image name that is referenced by a particular guid.
		/// </summary>
		/// <param name="nameGuid">The GUID that references the name to test for.</param>
		/// <returns>True or false depending on whether or not the database contains the given image name.</returns>
		public bool ContainsImageNameGuid(Guid nameGuid)
		{
			using (SortedDictionary<string,ImageData>.Enumerator en = this.GetEnumerator())
			{
				while (en.MoveNext())
					if (en.Current.Value.NameGuid == nameGuid)
						return true;
			}

			return false;
		}

		/// <summary>
		/// Cleans up this image database and removes references to any resources in the string dictionary.
		/// </summary>
		public void CleanUp()
		{
			using (SortedDictionary<string,ImageData>.Enumerator en = this.GetEnumerator())
			{
				while (en.MoveNext())
					Dictionary.RemoveEntries(en.Current.Value.NameGuid);
			}

			this.Clear();
		}

		#endregion
	}
}
