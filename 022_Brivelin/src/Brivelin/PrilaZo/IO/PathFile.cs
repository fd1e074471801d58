using System;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using System.Collections.Generic;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// This class contains information saved for every single Path.
    /// </summary>
    public class PathFile : BrivelinFile
    {
        /// <summary>
        /// The name of the folder we created.
        /// </summary>
        private string name;

        /// <summary>
        /// This is the image that identifies this file in the browser (and context menu).
        /// </summary>
        private Image image;

        /// <summary>
        /// Whether this instance has already been disposed.
        /// </summary>
        private bool lockImage = false;

        /// <summary>
        /// The names of this path, keyed by culture LCID.
        /// </summary>
        private readonly Dictionary<int, string> locales = new Dictionary<int, string>();
 
        /// <summary>
        /// Create default instance.
        /// </summary>
        public PathFile()
            : this(string.Empty, null)
        {
        }

        /// <summary>
        /// Constructor, for manual creation by the producing program.
        /// </summary>
        /// <param name="name">The name of the folder to which this file corresponds.</param>
        /// <param name="image">Optional image to be shown with this filename.</param>
        public PathFile(string name, Image image)
        {
            //assign instance vars.
            this.name = name;
            this.image = image;

            // The name is stored under the culture current at construction time; later names for
            // other cultures come only from reading a file.
            locales.Add(Application.CurrentCulture.LCID, name);
        }

        /// <summary>
        /// Initialize a PathFile with data from dirFile.
        /// </summary>
        /// <param name="dirFile">The directory file to get data from.</param>
        public PathFile(string dirFile)
        {
            PreviewInfo info = DirFile.CreatePreviewInfo(dirFile);
            //because we need it to not be disposed, but clone it to make sure its not
            //not changing structure as we read.
            name = info.Name;
            // The image is cloned before info is disposed, since disposing info may dispose the
            // image it holds; this instance then owns its own copy.
            image = (Image)info.Image.Clone();
            info.Dispose();
            
            locales.Add(Application.CurrentCulture.LCID, name);
        }

        /// <summary>
        /// Disposed this item.
        /// </summary>
        /// <param name="disposing">True if from Dispose, false if from finalizer.</param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                //we only want to do this once.
                if (lockImage == false)
                {
                    if (disposing == true)
                    {
                        if (image != null)
                        {
                            image.Dispose();
                        }
                    }
                    // Set even when called from the finalizer, so a later Dispose call does not
                    // touch the image again.
                    lockImage = true;
                }
            }
            finally
            {
                //always do most derived in constructor, first in destructor dispose...
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// The name of this PathFile, directory name is what is saved there.
        /// </summary>
        public string Name
        {
            get
            {
                return name;
            }
            set 
            {
                name = value;
                // Only an existing entry for the current culture is updated; if the name was read
                // under other cultures only, no new locale entry is added.
                if (locales.ContainsKey(Application.CurrentCulture.LCID) == true)
                {
                    locales[Application.CurrentCulture.LCID] = name;
                }
            }
        }

        /// <summary>
        /// The image for this PathFile.
        /// </summary>
        public Image Image
        {
            get
            {
                return image;
            }
            set 
            {
                // Assigning a new image disposes the old one, so callers must not keep using an
                // image once they replace it; assigning the same instance again disposes it.
                if (image != null)
                {
                    //we should dispose this image, because we have taken control of it.
                    image.Dispose();
                }
                image = value;
            }
        }

        /// <summary>
        /// Read the contents of a Brivelin Path File into our classes instance values.
        /// </summary>
        /// <param name="fileName">The file name of the Path file to read.</param>
        /// <exception cref="System.ArgumentNullException">If fileName is null.</exception>
        /// <exception cref="System.ArgumentOutOfRangeException">If fileName'd length is
        /// zero or directory doesn't exist.</exception>
        /// <exception cref="System.ArgumentException">If the file given is not an existing path
        /// and this is a Brivelin Path File, or the Brivelin file is unreadable/malformed.</exception>
        /// <exception cref="SecurityException">If the program cannot
        /// overwrite the given file due to security restrictions.</exception>
        /// <returns>Returns true if the file was able to be read, false otherwise.</returns>
        public override bool Read(string fileName)
        {
            bool ret = base.Read(fileName);

            if (ret == true)
            {
                foreach (FileChunk fc in Chunks)
                {
                    if (fc.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW)
                    {
                        // Each preview chunk replaces the locale names and the image; if several
                        // are present, the last one wins. The Image setter disposes the previous
                        // image.
                        locales.Clear();
                        Image = DecodePreviewChunk(fc, locales, out name);
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Write this instance out to a directory as a Path preview file.
        /// </summary>
        /// <param name="fileName">The file name to write the path to.</param>
        /// <exception cref="System.ArgumentNullException">If fileName is null.</exception>
        /// <exception cref="System.ArgumentOutOfRangeException">If fileName'd length is zero.</exception>
        /// <exception cref="System.ArgumentException">If the file already exists.</exception>
        /// <exception cref="SecurityException">If the program cannot
        /// overwrite the given file due to security restrictions.</exception>
        /// <returns>Returns true if writing is successful; otherwise false.</returns>
        public override bool Write(string fileName)
        {
            //remove all chunks we don't need yet.
            //do this before add, because otherwise the id's
            //may be conflicting.
            for (int i = 0; i < Chunks.Count; i++)
            {
                // Each chunk slot is nulled before its chunk is disposed, so the list never holds
                // a disposed chunk while the loop runs.
                FileChunk fc = Chunks[i];
                Chunks[i] = null;
                fc.Dispose();
            }
            // All old chunks are removed before the preview chunk is added so chunk ids start
            // fresh and cannot collide.
            Chunks.Clear();

            //The version of a path file is fixed, because it is just for identification
            //purposes, not data purposes.
            Header.Signature = BrivelinChunkIDs.CYG_CHUNK_ID_PATH_FILEHEAD;
            Header.VersionHigh = 0;
            Header.VersionLow = 1;

            //add in our preview chunk.
            FileChunk preview = CreatePreviewChunk(image as Bitmap, locales);
            if (preview == null)
            {
                return false;
            }
            int chunkId = Chunks.Add(preview);

            if (base.Write(fileName) == true)
            {
                // The file is made hidden only after a successful write. This sets the attributes
                // to Hidden alone, replacing any others on the file.
                File.SetAttributes(fileName, FileAttributes.Hidden);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns a PreviewInfo for the given file, or null if not available
        /// </summary>
        /// <param name="pathFile">The path to the file from which to get a preview info.</param>
        /// <returns>The PreviewInfo for dir, or null if unable to get a preview info.</returns>
        public static PreviewInfo CreatePreviewInfo(string pathFile)
        {
            PreviewInfo previewInfo =
                BrivelinFile.CreatePreviewInfo(pathFile, CyFileType.Any);
            if (previewInfo != null)
            {
                // When the stored name is just the file name, the extension is dropped, so
                // "Holiday.ext" shows as "Holiday".
                if (string.Equals(previewInfo.Name, Path.GetFileName(pathFile)))
                {
                    previewInfo.Name = Path.GetFileNameWithoutExtension(pathFile);
                }
                //we don't currently use this feature.
                previewInfo.Description = "";
            }
            return previewInfo;
        }
    }
}
