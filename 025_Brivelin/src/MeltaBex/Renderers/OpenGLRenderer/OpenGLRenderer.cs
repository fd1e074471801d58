using System;
using System.Collections.Generic;
using Brivelin.MeltaBex.Public;
using Tao.OpenGl;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace MeltaBex.Renderers.OpenGLRenderer
{
    /// <summary>
    /// Per-light flare data; CameraDepth starts at -1 until a depth is assigned.
    /// </summary>
    internal class LightInfo
    {
        public int FlareTextureID;
        public Vector3 SignificanceSize;
        public Vector3 LightSize;
        public bool AlwaysShow;
        public Matrix4 SigPosition;
        public Matrix4 LightPosition;
        /// <summary>
        /// Frame number of the last Get, compared against the dictionary's frame count to decide
        /// expiry.
        /// </summary>
        public int LastAccessFrame;
        public double CameraDepth = -1;
    }

    /// <summary>
    /// The lightinfo dictionary is a dictionary with the guid of ILightNodes
    /// which contains information about where to draw the GL_Flare things.
    /// 
    /// It has a autoremove function which removes older textures which
    /// have not been accessed for the last 200 frames.
    /// </summary>
    internal class InfoDictionary : Dictionary<Guid, LightInfo>
    {
        private const int AUTOREMOVECHECKEVERY = 25;
        private const int AUTOREMOVEAFTERFRAMECOUNT = 200;
        private int _CheckCounter;
        private int _FrameCount;

        /// <summary>
        /// Create new InfoDictionary.
        /// </summary>
        public InfoDictionary()
            : base()
        {
        }

        /// <summary>
        /// Gets the lightinfo of the given node.
        /// </summary>
        /// <param name="ILightNode">The ILightNode instance</param>
        /// <returns>Its LightInfo if it has one.</returns>
        public LightInfo Get(ILightNode ILightNode)
        {
            if (ILightNode is ILightNode)
            {
                if (ContainsKey(ILightNode.GUID))
                {
                    LightInfo existing = this[ILightNode.GUID];
                    // Touching the entry on every lookup keeps lights drawn each frame from
                    // expiring.
                    existing.LastAccessFrame = this.LastFrame;

                    return (existing);
                }
            }

            // Null is returned both for a null node and for a node without an entry.
            return (null);
        }

        /// <summary>
        /// Removes the lightinfo for a given ILightNode.
        /// </summary>
        /// <param name="ILightNode">The ILightNode instance.</param>
        public void Remove(ILightNode ILightNode)
        {
            if (ILightNode is ILightNode)
            {
                if (ContainsKey(ILightNode.GUID))
                {
                    LightInfo existing = this[ILightNode.GUID];
                    // The entry is read before removal so its flare texture can still be deleted
                    // afterwards.
                    bool res = Remove(ILightNode.GUID);

                    // Only ids of zero or more are treated as GL textures; a negative id means
                    // none to delete.
                    if (existing.FlareTextureID >= 0)
                    {
                        int[] textures = { existing.FlareTextureID };

                        Gl.glDeleteTextures(1, textures);
                    }
                }
            }
        }

        /// <summary>
        /// Removes all entries and deletes their flare textures.
        /// </summary>
        public void Clear()
        {
            // GL textures are deleted before the base clear drops the entries, otherwise their ids
            // would be lost while still allocated.
            foreach (KeyValuePair<Guid, LightInfo> kvp in this)
            {
                LightInfo existing = kvp.Value;

                if (existing is LightInfo)
                {
                    if (existing.FlareTextureID >= 0)
                    {

                        int[] textures = { existing.FlareTextureID };

                        Gl.glDeleteTextures(1, textures);
                    }
                }
            }

            base.Clear();
        }

        /// <summary>
        /// Scans at most once every 25 calls; an entry expires once more than 200 frames have
        /// passed since its last access, e.g. last access at frame 100 expires at a check at frame
        /// 301 or later.
        /// </summary>
        public void AutoRemove()
        {
            // An empty dictionary does not advance the check counter.
            if (Count <= 0)
            {
                return;
            }

            _CheckCounter++;

            if (_CheckCounter < AUTOREMOVECHECKEVERY)
            {
                return;
            }

            _CheckCounter = 0;

            // Keys are collected and removed after the loop because a Dictionary cannot be
            // modified while it is being enumerated.
            List<Guid> TOREMOVE = null;

            foreach (KeyValuePair<Guid, LightInfo> kvp in this)
            {
                LightInfo existing = kvp.Value;

                if (existing is LightInfo)
                {
                    // Entries with a negative flare texture id are never auto-removed.
                    if (existing.FlareTextureID >= 0)
                    {
                        if (LastFrame - existing.LastAccessFrame > AUTOREMOVEAFTERFRAMECOUNT)
                        {
                            int[] textures = { existing.FlareTextureID };

                            Gl.glDeleteTextures(1, textures);

                            if (TOREMOVE == null)
                            {
                                TOREMOVE = new List<Guid>();
                            }

                            TOREMOVE.Add(kvp.Key);
                        }
                    }
                }
            }

            if (TOREMOVE != null)
            {
                foreach (Guid GUID in TOREMOVE)
                {
                    bool ok = Remove(GUID);
                }
            }
        }


        /// <summary>
        /// Tells the dictionary that we have started a new frame.
        /// </summary>
        public void NewFrame()
        {
            _FrameCount++;

            // The frame count is raised before AutoRemove so expiry is measured against the
            // current frame.
            AutoRemove();
        }

        /// <summary>
        /// Sets AlwaysShow on every stored light.
        /// </summary>
        public void NewUpdate()
        {
            foreach (KeyValuePair<Guid, LightInfo> kvp in this)
            {
                LightInfo existing = kvp.Value;

                if (existing is LightInfo)
                {
                    existing.AlwaysShow = true;
                }
            }
        }


        /// <summary>
        /// Gives back the number of frames we have drawn up to now.
        /// </summary>
        public int LastFrame
        {
            get
            {
                return (_FrameCount);
            }
        }

    }

    /// <summary>
    /// GL texture id plus the frame in which it was last looked up or stored.
    /// </summary>
    internal class TextureInfo
    {
        public int TextureID;
        public int LastAccessFrame;
    }

    /// <summary>
    /// The texture dictionary is a dictionary with the guid of ITextures with their
    /// glTexture ids in it.
    /// 
    /// It has a autoremove function which removes older textures which
    /// are not accessed for the last 200 frames.
    /// </summary>
    internal class TextureDictionary : Dictionary<Guid, TextureInfo>
    {
        private const int AUTOREMOVECHECKEVERY = 25;
        private const int AUTOREMOVEAFTERFRAMECOUNT = 200;
        private int _CheckCounter;
        private int _FrameCount;

        /// <summary>
        /// Create new TextureDictionary.
        /// </summary>
        public TextureDictionary()
            : base()
        {
        }

        /// <summary>
        /// Gets the texture of a given ITexture.
        /// </summary>
        /// <param name="ITexture">The ITexture instance</param>
        /// <returns>Its GL texture if it has one.</returns>
        public int Get(ITexture ITexture)
        {
            if (ITexture is ITexture)
            {
                if (ContainsKey(ITexture.GUID))
                {
                    TextureInfo existing = this[ITexture.GUID];
                    existing.LastAccessFrame = _FrameCount;

                    return (existing.TextureID);
                }
            }

            // -1 means there is no cached texture; valid GL ids are compared as zero or more.
            return (-1);
        }

        /// <summary>
        /// Removes the texture for a given ITexture.
        /// </summary>
        /// <param name="ITexture">The ITexture instance</param>
        public void Remove(ITexture ITexture)
        {
            if (ITexture is ITexture)
            {
                if (ContainsKey(ITexture.GUID))
                {
                    TextureInfo existing = this[ITexture.GUID];
                    // The entry is read first so its GL texture can be deleted after the key is
                    // removed.
                    bool res = Remove(ITexture.GUID);

                    if (existing.TextureID >= 0)
                    {
                        int[] textures = { existing.TextureID };

                        Gl.glDeleteTextures(1, textures);
                    }
                }
            }
        }

        /// <summary>
        /// Removes all entries and deletes their GL textures.
        /// </summary>
        public void Clear()
        {
            // Deletes the GL textures before the base clear, so the ids are still known.
            foreach (KeyValuePair<Guid, TextureInfo> kvp in this)
            {
                TextureInfo existing = kvp.Value;
                if (existing is TextureInfo)
                {
                    if (existing.TextureID >= 0)
                    {

                        int[] textures = { existing.TextureID };

                        Gl.glDeleteTextures(1, textures);
                    }
                }
            }

            base.Clear();
        }

        /// <summary>
        /// Stores the GL texture id for the given ITexture.
        /// </summary>
        /// <param name="ITexture">The ITexture instance</param>
        /// <param name="ID">The GL texture id</param>
        public void Set(ITexture ITexture, int ID)
        {
            // Add throws if the GUID is already present; callers call Get first and store only on
            // a miss.
            if (ITexture is ITexture)
            {
                TextureInfo ti = new TextureInfo();
                ti.TextureID = ID;
                // A new entry counts as accessed now, so it is not expired at the next check.
                ti.LastAccessFrame = _FrameCount;

                Add(ITexture.GUID, ti);
            }
        }

        /// <summary>
        /// Removes all images which have not been accessed for the last 200 frames.
        /// </summary>
        public void AutoRemove()
        {
            // Checks at most once every 25 calls; an entry is dropped once more than 200 frames
            // have passed since its last access.
            if (Count <= 0)
            {
                return;
            }

            _CheckCounter++;

            if (_CheckCounter < AUTOREMOVECHECKEVERY)
            {
                return;
            }

            _CheckCounter = 0;

            // Removal happens after enumeration, since changing the dictionary during foreach
            // throws.
            List<Guid> TOREMOVE = null;

            foreach (KeyValuePair<Guid, TextureInfo> kvp in this)
            {
                TextureInfo existing = kvp.Value;

                if (existing is TextureInfo)
                {
                    if (existing.TextureID >= 0)
                    {
                        if (_FrameCount - existing.LastAccessFrame > AUTOREMOVEAFTERFRAMECOUNT)
                        {
                            int[] textures = { existing.TextureID };

                            Gl.glDeleteTextures(1, textures);

                            if (TOREMOVE == null)
                            {
                                TOREMOVE = new List<Guid>();
                            }

                            TOREMOVE.Add(kvp.Key);
                        }
                    }
                }
            }

            if (TOREMOVE != null)
            {
                foreach (Guid GUID in TOREMOVE)
                {
                    bool ok = Remove(GUID);
                }
            }
        }

        /// <summary>
        /// Gets the gl texture id for a given ITexture.
        /// </summary>
        /// <param name="ITexture">The ITexture instance</param>
        /// <returns>Its GL texture id</returns>
        public int GetGLTexture(ITexture ITexture)
        {
            if (ITexture is ITexture)
            {
                // A texture without pixel data cannot be uploaded, so nothing is cached for it.
                if (ITexture.Pixels == null)
                {
                    return (-1);
                }

                // A cache hit also refreshes the entry's last access frame through Get.
                int TextureID = Get(ITexture);

                if (TextureID >= 0)
                {
                    return (TextureID);
                }

                int[] textures = { 0 };
                bool success = true;

                try
                {
                    Gl.glEnable(Gl.GL_TEXTURE_2D);
                    Gl.glGenTextures(1, textures);

                    Gl.glBindTexture(Gl.GL_TEXTURE_2D, textures[ 0]);
                    // Builds the whole mipmap chain, which the LINEAR_MIPMAP_LINEAR min filter
                    // below relies on. The return code is not checked; only an exception counts as
                    // failure.
                    int r = Glu.gluBuild2DMipmaps(Gl.GL_TEXTURE_2D, 4, ITexture.Width, ITexture.Height, Gl.GL_BGRA_EXT, Gl.GL_UNSIGNED_BYTE, ITexture.Pixels);

                    // If either side is 32 pixels or less, for example a 32x256 image, nearest
                    // filtering is used instead of linear blending.
                    if (ITexture.Width <= 32 || ITexture.Height <= 32)
                    {
                        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_NEAREST);
                        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_NEAREST);
                    }
                    else
                    {
                        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR);
                        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR_MIPMAP_LINEAR);
                    }

                    Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_S, Gl.GL_REPEAT);
                    Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_T, Gl.GL_REPEAT);
                }
                catch
                {
                    success = false;
                }

                if (success == false)
                {
                    return (-1);
                }

                // Caches the id under the texture GUID so later calls reuse it.
                Set(ITexture, textures[0]);

                return (textures[0]);
            }

            return (-1);
        }

        /// <summary>
        /// Gets the gl texture id for a given ITexture with no mipmapping
        /// </summary>
        /// <param name="ITexture">The ITexture instance</param>
        /// <returns>Its GL texture id</returns>
        public int GetGLTextureNoMipmap(ITexture ITexture)
        {
            if (ITexture is ITexture)
            {
                if (ITexture.Pixels == null)
                {
                    return (-1);
                }

                // Shares the cache with GetGLTexture, so a texture first uploaded with mipmaps is
                // returned as it is.
                int TextureID = Get(ITexture);

                if (TextureID >= 0)
                {
                    return (TextureID);
                }

                int[] textures = { 0 };
                bool success = true;

                try
                {
                    Gl.glEnable(Gl.GL_TEXTURE_2D);
                    Gl.glGenTextures(1, textures);

                    Gl.glBindTexture(Gl.GL_TEXTURE_2D, textures[0]);
                    // Uploads only level 0, so the min filter must not use mipmaps; NEAREST below
                    // keeps the texture complete.
                    Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, 4, ITexture.Width, ITexture.Height, 0, Gl.GL_BGRA_EXT, Gl.GL_UNSIGNED_BYTE, ITexture.Pixels);

                    Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_NEAREST);
                    Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_NEAREST);

                    Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_S, Gl.GL_REPEAT);
                    Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_T, Gl.GL_REPEAT);
                }
                catch
                {
                    success = false;
                }

                if (success == false)
                {
                    return (-1);
                }

                Set(ITexture, textures[0]);
                
                return (textures[0]);
            }

            return (-1);
        }

        
        /// <summary>
        /// Tells the dictionary that we have started a new frame.
        /// </summary>
        public void NewFrame()
        {
            // The frame counter is independent of the light dictionary's counter; each cache needs
            // its own NewFrame call.
            _FrameCount++;
            AutoRemove();
        }

    }
}
