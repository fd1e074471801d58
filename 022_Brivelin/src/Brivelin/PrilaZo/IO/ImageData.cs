using System;
using System.IO;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Globalization;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// A simple serializable class that holds data about images (files) using for flyin preview or for plugins.
    /// </summary>
    [Serializable]
    public class ImageData : ICloneable, ISerializable
    {
        /// <summary>
        /// Name is not stored here; nameGuid is the key under which Name lives in the shared
        /// Dictionary, so copies and clones that keep the same guid share one name entry.
        /// </summary>
        Guid nameGuid;
        double width;
        double height;

        /// <summary>
        /// The largest difference at which two sizes are still considered equal.
        /// </summary>
        private const double Tolerance = 1e-08;

        #region XSerializer Protecten

        /// <summary>
        /// This function is protected, but not private because we want to be able to
        /// simply inherent from this class and reuse the functionallity, with the power of ISerializable.
        /// </summary>
        protected ImageData(SerializationInfo info, StreamingContext context)
        {

            // The three keys must match the ones written in GetObjectData exactly, or
            // deserialization fails to find the values.
            nameGuid = (Guid)info.GetValue(A.PC.L(18449), typeof(Guid));
            width = info.GetDouble(A.PC.L(18466));
            height = info.GetDouble(A.PC.L(18477));
		}

		#endregion

		#region ISerializable Members

        /// <summary>
        /// This function is public virtual so that derived classes can control
        /// what fields are serialized.
        /// </summary>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            info.AddValue(A.PC.L(18449), nameGuid);
            info.AddValue(A.PC.L(18466), width);
            info.AddValue(A.PC.L(18477), height);
		}

		#endregion

        /// <summary>
        /// Create a default ImageData.
        /// </summary>
        public ImageData()
        {
            // A fresh guid means a new ImageData has no Name until one is set or added to the
            // Dictionary; Name then returns whatever Dictionary.GetEntry gives for an unknown key.
            nameGuid = Guid.NewGuid();
            width = 1.0;
            height = 1.0;
        }

        /// <summary>
        /// Creates another ImageData as a copy of the given ImageData.
        /// </summary>
        /// <param name="source">The ImageData to be copied to this one</param>
        public ImageData(ImageData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(A.PC.L(18586));
            }

            // The guid is copied, not regenerated, so the copy and the source resolve to the same
            // Dictionary entry and renaming one renames both.
            this.nameGuid = source.nameGuid;
            this.width = source.width;
            this.height = source.height;
        }

        /// <summary>
        /// Clones this object, and returns a clone of it (returned as an object).
        /// </summary>
        /// <returns>A clone of this ImageData (returned as an object).</returns>
        public virtual Object Clone()
        {
            return new ImageData(this);
        }

        /// <summary>
        /// The Name of the image, as it is saved in the Dictionary, where Name 
        /// is the name of the image with the key of nameGuid.
        /// </summary>
        public string Name
        {
            get 
            {
                return Dictionary.GetEntry(nameGuid);
            }
            set 
            {
                // Setting Name writes to the shared Dictionary under nameGuid, so it also changes
                // the Name of every ImageData holding the same guid.
                Dictionary.AddEntry(nameGuid, value);
            }
        }

        /// <summary>
        /// The unique name of the image, as stored in the dictionary.
        /// </summary>
        public Guid NameGuid
        {
            get { return nameGuid; }
            set { nameGuid = value; }
        }

        /// <summary>
        /// The width of all of the desire images.
        /// </summary>
        public double Width
        {
            get { return width; }
            set { width = value; }
        }

        /// <summary>
        /// The height of all of the desire images.
        /// </summary>
        public double Height
        {
            get { return height; }
            set { height = value; }
        }

        /// <summary>
        /// Compare's two ImageDatas for equality, in the typical C# manner 
        /// (using on the == operator, not .Equals
        /// </summary>
        /// <param name="data1">The first ImageData to compare.</param>
        /// <param name="data2">The second ImageData to compare.</param>
        /// <returns>Retruns true if both ImageDatas have equal members (data1.Name == data2.Name, 
        /// data1.width == data2.width, data1.height == data2.height); otherwise, false.</returns>
        public static bool operator ==(ImageData data1, ImageData data2)
        {
            if (Object.ReferenceEquals(data1, data2) == true)
            {
                return true;
            }
            if ((Object.ReferenceEquals(data1, null) == true) || (Object.ReferenceEquals(data2, null) == true))
            {
                return false;
            }
            return data1.Equals(data2);
        }

        /// <summary>
        /// Compare's two ImageDatas for inequality, in the typical C# manner 
        /// (using on the != operator, not !.Equals)
        /// </summary>
        /// <param name="data1">The first ImageData to compare.</param>
        /// <param name="data2">The second ImageData to compare.</param>
        /// <returns>Retruns false if both ImageDatas have equal members (data1.Name == data2.Name, 
        /// data1.width == data2.width, data1.height == data2.height); otherwise, true.</returns>
        public static bool operator !=(ImageData data1, ImageData data2)
        {
            return !(data1 == data2);
        }

        /// <summary>
        /// Compare's two Objects for equality, in the typical .Net/C# manner 
        /// (using on the == operator, not .Equals or ReferenceEquals (which only tests a reference).
        /// </summary>
        /// <param name="obj">True if the object being tested and this ImageDatas have equal members 
        /// (data1.Name == data2.Name, data1.width == data2.width, data1.height == data2.height), 
        /// or if they are references to the same object; otherwise, false.</param>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            ImageData img = obj as ImageData;
            if (img != null)
            {
                // Width and height count as equal when they differ by less than Tolerance, so 1.0
                // and 1.000000001 are equal here. Names are compared through the Dictionary rather
                // than by guid.
                return (Name == img.Name) && 
                    (Math.Abs(width - img.width) < Tolerance) && (Math.Abs(height - img.height) < Tolerance);
            }

            return false;
        }

        /// <summary>
        /// Generates a hashcode for this ImageData, useful when using ImageData in a collection.
        /// </summary>
        public override int GetHashCode()
        {
            // The hash uses only the looked-up name, since Equals compares names and compares
            // sizes with a tolerance, so two instances that are Equal always hash the same.
            string n = Name;
            return (n == null) ? 0 : n.GetHashCode();
        }

        /// <summary>
        /// Returns a string that is used to display this information, in debugging an other places.
        /// </summary>
        /// <returns>Returns the name of the image that this structure contains.</returns>
        public override string ToString()
        {
            return string.Format(A.PC.L(18490), Name);
        }

        /// <summary>
        /// Read the ImageData of an image from the ImageDatabase.
        /// </summary>
        /// <param name="file">The file (be default the full path and filename of an image file).</param>
        /// <param name="defaultOnFailure">
        /// If true, a new default ImageData is created when none is found for the image;
        /// otherwise null is returned in that case.
        /// </param>
        /// <returns>The ImageData of the image, or null if none was found and defaultOnFailure is false.</returns>
        public static ImageData ReadImageData(string file, bool defaultOnFailure)
        {
            if (File.Exists(file) == false)
            {
                throw new BaseArgumentException(A.PC.L(18497), A.PC.L(18556));
            }

            string name = Path.GetDirectoryName(file);
            // The file name is lower-cased so lookups in the per-folder database ignore case;
            // "Photo.JPG" and "photo.jpg" map to the same key.
            string fileName = Path.GetFileName(file).ToLower();
            // The database is one file per folder, sitting beside the images it describes.
            string databaseFile = Path.Combine(name, A.PC.L(18565));

            ImageData data = null;
            if (File.Exists(databaseFile))
            {
                ImageDatabaseFile imageDatabaseFile = new ImageDatabaseFile();
                if (imageDatabaseFile.Read(databaseFile))
                {
                    if (imageDatabaseFile.ImageDatabase.ContainsKey(fileName))
                        data = (ImageData)imageDatabaseFile.ImageDatabase[fileName].Clone();
                }

                //remove the dictionary entries of the other images, since they are not kept.
                foreach (KeyValuePair<string, ImageData> setting in imageDatabaseFile.ImageDatabase)
                {
                    if (string.Compare(fileName, setting.Key, true) != 0)
                        Dictionary.RemoveEntry(setting.Value.NameGuid);
                }
                // Cleared after the Dictionary cleanup, because the loop above needs the entries
                // to find their guids.
                imageDatabaseFile.ImageDatabase.Clear();
            }

            // When the database is missing, unreadable or lacks this file, a default 1.0 by 1.0
            // entry named after the lower-cased file name is created only if the caller asked for
            // it; otherwise null is returned.
            if ((data == null) && (defaultOnFailure == true))
            {
                data = new ImageData();
                Dictionary.AddEntry(data.nameGuid, fileName);
            }

            return data;
        }

        /// <summary>
        /// Write the given imageData to the database at the given file.
        /// </summary>
        /// <param name="file">The file (be default the full path and filename of an image file).</param>
        /// <param name="imageData">The image data to save with the givenimage.</param>
        public static void WriteImageData(string file, ImageData imageData)
        {
            if (File.Exists(file) == false)
            {
                throw new BaseArgumentException(A.PC.L(18497), A.PC.L(18556));
            }

            string name = Path.GetDirectoryName(file);
            string fileName = Path.GetFileName(file).ToLower();
            string databaseFile = Path.Combine(name, A.PC.L(18565));

            ImageDatabaseFile imageDatabaseFile;
            if (File.Exists(databaseFile))
			{
                imageDatabaseFile = new ImageDatabaseFile();
                if (imageDatabaseFile.Read(databaseFile) == true)
                {
                    // An existing entry is updated in place, keeping its object in the database,
                    // rather than being replaced.
                    if (imageDatabaseFile.ImageDatabase.ContainsKey(fileName) == true)
                    {
                        ImageData data = imageDatabaseFile.ImageDatabase[fileName];
                        data.nameGuid = imageData.nameGuid;
                        data.height = imageData.height;
                        data.width = imageData.width;
                    }
                    else
                    {
                        // A clone is stored so that the caller's object is not held by the
                        // database and is not affected when the database is cleared below.
                        imageDatabaseFile.ImageDatabase.Add(fileName, (ImageData)imageData.Clone());
                    }
                }
                else
                {
                    return;
                }
            }
            else
            {
                // With no database file yet, one is built from the folder and the entry for this
                // file, if the new database has one, takes the given values.
                imageDatabaseFile = new ImageDatabaseFile(name);
                ImageData data = imageDatabaseFile.ImageDatabase[fileName];
                if (data != null)
                {
                    data.nameGuid = imageData.nameGuid;
                    data.height = imageData.height;
                    data.width = imageData.width;
                }
            }

            // The result of writing is not reported to the caller; a failed write leaves the
            // method returning normally.
            bool result = imageDatabaseFile.Write(databaseFile);

            //remove the dictionary entries of the other images, since they are not kept.
            foreach (KeyValuePair<string, ImageData> setting in imageDatabaseFile.ImageDatabase)
            {
                if (string.Compare(fileName, setting.Key, true) != 0)
                    Dictionary.RemoveEntry(setting.Value.NameGuid);
            }
            imageDatabaseFile.ImageDatabase.Clear();
        }
    }
}
