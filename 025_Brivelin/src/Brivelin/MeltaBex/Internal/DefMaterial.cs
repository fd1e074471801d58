using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.IO;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Internal
{
    /// <summary>
    /// Implements a standard material.
    /// </summary>
    internal class DefMaterial : IMaterial, ICloneable
    {
        #region Protected fields

        /// <summary>
        /// Specifies whether the material is two-sided. Defaults to false.
        /// </summary>
        protected bool twoSided;
        /// <summary>
        /// Holds the base color of the material. Defaults to solid white.
        /// </summary>
        protected Color4 baseColor = new Color4(1, 1, 1, 0);
        /// <summary>
        /// Holds the diffuse intensity of the material, between 0.0 and 1.0. Defaults to 0.6.
        /// </summary>
        protected double diffuseIntensity = 0.6;
        /// <summary>
        /// Holds the specular color of the material. Defaults to solid white.
        /// </summary>
        protected Color4 specularColor = new Color4(1, 1, 1, 0);
        /// <summary>
        /// Holds the specular intensity of the material, between 0.0 and 2.0. Defaults to 0.4.
        /// </summary>
        protected double specularIntensity = 0.4;
        /// <summary>
        /// Holds the shininess of the material, between 0.0 and 1.0. Defaults to 0.5.
        /// </summary>
        protected double shininess = 0.5;
        /// <summary>
        /// Specifies whether the material should be reflective. Defaults to false.
        /// </summary>
        protected bool reflective;
        /// <summary>
        /// Holds the emissive color of the material. Defaults to solid white.
        /// </summary>
        protected Color4 emissiveColor = new Color4(1, 1, 1, 0);
        /// <summary>
        /// Holds the emissive intensity of the material, between 0.0 and 1.0. Defaults to 0.0.
        /// </summary>
        protected double emissiveIntensity;
        /// <summary>
        /// Holds the transparency of the material, between 0.0 (totally transparent) and 1.0 (totally opaque). Defaults to 0.0.
        /// </summary>
        protected double transparency;
        /// <summary>
        /// Holds the refractive factor of the material. Defaults to 1.0.
        /// </summary>
        protected double refraction = 1;
        /// <summary>
        /// Holds a reference to the base texture of the material. Defaults to null.
        /// </summary>
        protected ITexture baseTexture;
        /// <summary>
        /// Holds a reference to the normal map of the material. Defaults to null.
        /// </summary>
        protected ITexture normalMap;
        /// <summary>
        /// Holds the normal map gain of the material. Defaults to 1.0.
        /// </summary>
        protected double normalMapGain = 1;
        /// <summary>
        /// Specifies whether the material uses a reflection map. Defaults to false.
        /// </summary>
        protected bool reflectionMap = false;
        /// <summary>
        /// Specifies whether to modulate the texture by the material color. Defaults to false.
        /// </summary>
        protected bool textureModulation = false;
        /// <summary>
        /// Holds the mix factor between the base color and the base texture of the material, between 0.0 and 1.0.
        /// Defaults to 1.0.
        /// </summary>
        protected double textureMix = 1;
        /// <summary>
        /// Holds a user-defined tag object. Defaults to null.
        /// </summary>
        protected object tag;
        /// <summary>
        /// Specifies whether to lock disposing of the instance. Defaults to false.
        /// </summary>
        protected bool lockDispose = false;

        /// <summary>
        /// Holds the unique name GUID of the material.
        /// </summary>
        private Guid _nameGuid = Guid.NewGuid();

        /// <summary>
        /// Holds the guid of the material.
        /// </summary>
        private Guid _guid = Guid.NewGuid();

        /// <summary>
        /// Holds a reference to the factory used to created this object.
        /// </summary>
        private IMaterialFactory _factoryRef;

        /// <summary>
        /// Holds the reference count of this object.
        /// </summary>
        private int _refCount;

        #endregion

        #region Methods

        /// <summary>
        /// Constructs a DefMaterial instance.
        /// </summary>
        public DefMaterial(IMaterialFactory factory)
        {
            // remember the factory
            _factoryRef = factory;

            // add a name for this material
            Dictionary.AddEntry(_nameGuid, "");
        }

        /// <summary>
        /// Clones the material without cloning the textures.
        /// Same as calling Clone(false).
        /// </summary>
        /// <returns>A clone of this material.</returns>
        /// <see cref="IMaterial.Clone"/>
        public virtual object Clone()
        {
            // Textures are shared by reference here, and each shared texture gains one reference.
            return Clone(false);
        }

        #endregion

        #region IMaterial properties

        /// <summary>
        /// See <see cref="IMaterial.Name"/>.
        /// </summary>
        public virtual string Name
        {
            // The name is kept in Dictionary under _nameGuid, not in a field of this object, so
            // materials sharing a NameGUID share one name.
            get { return Dictionary.GetEntry(_nameGuid); }
            set { Dictionary.SetEntry(_nameGuid, value); }
        }

        /// <summary>
        /// See <see cref="IMaterial.NameGUID"/>.
        /// </summary>
        public virtual Guid NameGUID
        {
            get { return _nameGuid; }
            // Only the key changes; the old entry is left in Dictionary, and the finalizer then
            // removes the entries of the new key.
            set { _nameGuid = value; }
        }

        /// <summary>
        /// See <see cref="IMaterial.GUID"/>.
        /// </summary>
        public virtual Guid GUID
        {
            get
            {
                return _guid;
            }
            set
            {
                // The old value is kept so the scene manager can move its lookup from the old GUID
                // to the new one.
                Guid oldGuid = _guid;
                _guid = value;
                SceneManager.OnMaterialGuidChanged(this, oldGuid, _guid);
            }
        }

        /// <summary>
        /// Returns a reference to the factory used to created this object.
        /// </summary>
        public virtual IMaterialFactory Factory
        {
            get { return _factoryRef; }
        }


        /// <summary>
        /// See <see cref="IMaterial.TwoSided"/>.
        /// </summary>
        public virtual bool TwoSided
        {
            get { return twoSided; }
            set { twoSided = value; }
        }


        /// <summary>
        /// See <see cref="IMaterial.HasColor"/>.
        /// </summary>
        public virtual bool HasColor
        {
            get { return true; }
        }

        /// <summary>
        /// See <see cref="IMaterial.BaseColor"/>.
        /// </summary>
        public virtual Color4 BaseColor
        {
            get { return baseColor; }
            set
            {
                // The value is copied into the existing Color4 and not stored, so later changes to
                // the caller's object do not reach the material, and the color reference handed
                // out by the getter stays the same object.
                baseColor.CopyValuesFrom(value);
                // Clip keeps the components in the valid color range, whatever the caller passed.
                baseColor.Clip();
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.DiffuseIntensity"/>.
        /// </summary>
        public virtual double DiffuseIntensity
        {
            get
            {
                return diffuseIntensity;
            }
            set
            {
                // Out-of-range values are clamped to 0..1 instead of rejected; for example, 1.3 is
                // stored as 1.
                if (value < 0) { diffuseIntensity = 0; }
                else if (value > 1) { diffuseIntensity = 1; }
                else
                {
                    diffuseIntensity = value;
                }
            }
        }


        /// <summary>
        /// See <see cref="IMaterial.HasSpecular"/>.
        /// </summary>
        public virtual bool HasSpecular
        {
            get { return true; }
        }

        /// <summary>
        /// See <see cref="IMaterial.SpecularColor"/>.
        /// </summary>
        public virtual Color4 SpecularColor
        {
            get { return specularColor; }
            set
            {
                specularColor.CopyValuesFrom(value);
                specularColor.Clip();
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.SpecularIntensity"/>.
        /// </summary>
        public virtual double SpecularIntensity
        {
            get
            {
                return specularIntensity;
            }
            set
            {
                // Specular intensity is clamped to 0..2, unlike the other intensities, which are
                // clamped to 0..1; 2.5 is stored as 2.
                if (value < 0) { specularIntensity = 0; }
                else if (value > 2) { specularIntensity = 2; }
                else
                {
                    specularIntensity = value;
                }
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.Shininess"/>.
        /// </summary>
        public virtual double Shininess
        {
            get
            {
                return shininess;
            }
            set
            {
                if (value < 0) { shininess = 0; }
                else if (value > 1) { shininess = 1; }
                else
                {
                    shininess = value;
                }
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.IsReflective"/>.
        /// </summary>
        public virtual bool IsReflective
        {
            get { return reflective; }
            set { reflective = value; }
        }


        /// <summary>
        /// See <see cref="IMaterial.HasEmissive"/>.
        /// </summary>
        public virtual bool HasEmissive
        {
            get
            {
                // Any value below one 8-bit step, 1/256 (about 0.0039), counts as no emission, so
                // near-zero values do not switch emissive shading on.
                if (emissiveIntensity < 1.0 / 256.0) { return false; }
                // A color that is black within one 8-bit step in all of r, g and b gives no
                // emission, whatever the intensity.
                if (emissiveColor.r < 1.0 / 256.0 && emissiveColor.g < 1.0 / 256.0 && emissiveColor.b < 1.0 / 256.0) { return false; }
                return true;
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.EmissiveColor"/>.
        /// </summary>
        public virtual Color4 EmissiveColor
        {
            get { return emissiveColor; }
            set
            {
                emissiveColor.CopyValuesFrom(value);
                emissiveColor.Clip();
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.EmissiveIntensity"/>.
        /// </summary>
        public virtual double EmissiveIntensity
        {
            get
            {
                return emissiveIntensity;
            }
            set
            {
                if (value < 0) { emissiveIntensity = 0; }
                else if (value > 1) { emissiveIntensity = 1; }
                else
                {
                    emissiveIntensity = value;
                }
            }
        }


        /// <summary>
        /// See <see cref="IMaterial.HasTransparency"/>.
        /// </summary>
        public virtual bool HasTransparency
        {
            get
            {
                // A base texture with an alpha channel makes the material transparent even when
                // Transparency is 0.
                if ((baseTexture != null) && baseTexture.AlphaChannel) { return true; }
                // The same one-step threshold applies here: 0.003 counts as opaque, and 0.005
                // counts as transparent.
                if (transparency > 1.0 / 256.0) { return true; }
                return false;
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.Transparency"/>.
        /// </summary>
        public virtual double Transparency
        {
            get
            {
                return transparency;
            }
            set
            {
                if (value < 0) { transparency = 0; }
                else if (value > 1) { transparency = 1; }
                else
                {
                    transparency = value;
                }
            }
        }


        /// <summary>
        /// See <see cref="IMaterial.Refraction"/>.
        /// </summary>
        public virtual double Refraction
        {
            get
            {
                return refraction;
            }
            set
            {
                // Values below 1 are raised to 1, so the refraction factor is never under 1.
                if (value < 1) { refraction = 1; }
                else { refraction = value; }
            }
        }


        /// <summary>
        /// See <see cref="IMaterial.HasTexture"/>.
        /// </summary>
        public virtual bool HasTexture
        {
            get { return baseTexture != null; }
        }

        /// <summary>
        /// See <see cref="IMaterial.BaseTexture"/>.
        /// </summary>
        public virtual ITexture BaseTexture
        {
            get { return baseTexture; }
            set
            {
                ITexture oldTexture = baseTexture;
                // Assigning the texture already held returns early; without this check the count
                // would go down and could reach zero, which removes the texture from the scene
                // manager.
                if (oldTexture == value) { return; }
                baseTexture = value;
                // The new texture is counted before the old one is released, so on the way out
                // only the old texture can drop to zero.
                if (baseTexture != null) { baseTexture.ReferenceCount++; }
                if (oldTexture != null) { oldTexture.ReferenceCount--; }
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.HasNormalMap"/>.
        /// </summary>
        public virtual bool HasNormalMap
        {
            get { return normalMap != null; }
        }

        /// <summary>
        /// See <see cref="IMaterial.NormalMap"/>.
        /// </summary>
        public virtual ITexture NormalMap
        {
            get { return normalMap; }
            set
            {
                ITexture oldTexture = normalMap;
                // Same reference-count order as BaseTexture: increment the new map, then decrement
                // the old one.
                if (oldTexture == value) { return; }
                normalMap = value;
                if (normalMap != null) { normalMap.ReferenceCount++; }
                if (oldTexture != null) { oldTexture.ReferenceCount--; }
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.NormalMapGain"/>.
        /// </summary>
        public virtual double NormalMapGain
        {
            get { return normalMapGain; }
            set
            {
                // Normal map gain is clamped to -1..1 and may be negative.
                if (value < -1) { normalMapGain = -1; }
                else if (value > 1) { normalMapGain = 1; }
                else
                {
                    normalMapGain = value;
                }
            }
        }

        /// <summary>
        /// See <see cref="IMaterial.ReflectionMap"/>.
        /// </summary>
        public virtual bool ReflectionMap
        {
            get { return reflectionMap; }
            set { reflectionMap = value; }
        }

        /// <summary>
        /// See <see cref="IMaterial.TextureModulation"/>.
        /// </summary>
        public virtual bool TextureModulation
        {
            get { return textureModulation; }
            set { textureModulation = value; }
        }

        /// <summary>
        /// See <see cref="IMaterial.TextureMix"/>.
        /// </summary>
        public virtual double TextureMix
        {
            get
            {
                return textureMix;
            }
            set
            {
                if (value < 0) { textureMix = 0; }
                else if (value > 1) { textureMix = 1; }
                else
                {
                    textureMix = value;
                }
            }
        }


        /// <summary>
        /// See <see cref="IMaterial.Tag"/>.
        /// </summary>
        public virtual object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        /// <summary>
        /// See <see cref="IMaterial.LockDispose"/>.
        /// </summary>
        public virtual bool LockDispose
        {
            get
            {
                return lockDispose;
            }
            set
            {
                lockDispose = value;
            }
        }

        #endregion

        #region IMaterial methods

        /// <summary>
        /// Clones this material. You need to cast the return object as a IMaterial interface.
        /// </summary>
        /// <param name="cloneTextures">Specifies whether the textures (base and normal maps) should also be cloned,
        /// as opposed to referenced only.</param>
        /// <returns>A clone of this material.</returns>
        /// <remarks>The cloned material is not registered with the scene manager, and the caller is
        /// responsible for its management.</remarks>
        public virtual IMaterial Clone(bool cloneTextures)
        {
            // call the scene manager to create the material for correct sizing
            IMaterial newMat = SceneManager.CreateMaterial(Factory.Name);

            // copy settings
            newMat.CopyFrom(this, cloneTextures);

            return newMat;
        }


        /// <summary>
        /// Copies the settings from another material to this material. The destination material
        /// (this one) must be of a type that can accept values from the source material.
        /// </summary>
        /// <param name="sourceMaterial">The material to copy the properties from.</param>
        /// <param name="cloneTextures">Specifies whether the textures (base and normal maps) should also be cloned,
        /// as opposed to referenced only.</param>
        /// <exception cref="BaseArgumentNullException"><paramref name="sourceMaterial"/> is null.</exception>
        public virtual void CopyFrom(IMaterial sourceMaterial, bool cloneTextures)
        {
            // Checked before any field is written, so a null source leaves this material
            // unchanged.
            if (sourceMaterial == null) { throw new BaseArgumentNullException(A.LN.L(240887)); }

            // set things internally rather than going through properties
            // to prevent extra clamping.
            this.Name = sourceMaterial.Name;
            // The fields are written directly, so source values outside this material's setter
            // ranges are kept as they are.
            this.twoSided = sourceMaterial.TwoSided;
            this.diffuseIntensity = sourceMaterial.DiffuseIntensity;
            // Colors are copied into this material's own Color4 objects, never shared with the
            // source.
            this.baseColor.CopyValuesFrom(sourceMaterial.BaseColor);
            this.specularColor.CopyValuesFrom(sourceMaterial.SpecularColor);
            this.specularIntensity = sourceMaterial.SpecularIntensity;
            this.shininess = sourceMaterial.Shininess;
            this.reflective = sourceMaterial.IsReflective;
            this.emissiveColor.CopyValuesFrom(sourceMaterial.EmissiveColor);
            this.emissiveIntensity = sourceMaterial.EmissiveIntensity;

            this.transparency = sourceMaterial.Transparency;
            this.refraction = sourceMaterial.Refraction;
            this.normalMapGain = sourceMaterial.NormalMapGain;
            this.reflectionMap = sourceMaterial.ReflectionMap;
            this.textureModulation = sourceMaterial.TextureModulation;
            this.textureMix = sourceMaterial.TextureMix;

            // keep old references
            ITexture oldBaseTexture = this.baseTexture;
            // The old textures are kept so they can be released only after the new ones are
            // counted; if source and target share a texture, its count never passes through zero.
            ITexture oldNormalMap = this.normalMap;

            // see if we need to clone textures
            if (cloneTextures)
            {
                // clone base texture
                if (sourceMaterial.BaseTexture != null)
                {
                    // Each cloned texture is a new object created through the scene manager; it
                    // starts at the count given below.
                    this.baseTexture = (ITexture)sourceMaterial.BaseTexture.Clone();
                }
                else
                {
                    this.baseTexture = null;
                }
                // clone normal map
                if (sourceMaterial.NormalMap != null)
                {
                    this.normalMap = (ITexture)sourceMaterial.NormalMap.Clone();
                }
                else
                {
                    this.normalMap = null;
                }
            }
            else // reference the textures
            {
                // Reference mode: both materials now hold the same texture objects.
                this.baseTexture = sourceMaterial.BaseTexture;
                this.normalMap = sourceMaterial.NormalMap;
            }

            // reference new textures
            if (this.baseTexture != null) { this.baseTexture.ReferenceCount++; }
            // One reference is taken for each texture slot this material now fills.
            if (this.normalMap != null) { this.normalMap.ReferenceCount++; }

            // unreference old textures
            if (oldBaseTexture != null) { oldBaseTexture.ReferenceCount--; }
            // Releasing last means a texture that is both old and new ends where it started.
            if (oldNormalMap != null) { oldNormalMap.ReferenceCount--; }
        }

        /// <summary>
        /// Copies the settings from this material to another material. The destination material
        /// must be of a type that can accept values from this (the source) material.
        /// </summary>
        /// <param name="targetMaterial">The material to copy the properties to.</param>
        /// <param name="cloneTextures">Specifies whether the textures (base and normal maps) should also be cloned,
        /// as opposed to referenced only.</param>
        /// <exception cref="BaseArgumentNullException"><paramref name="targetMaterial"/> is null.</exception>
        public virtual void CopyTo(IMaterial targetMaterial, bool cloneTextures)
        {
            // Same null rule as CopyFrom; the copy itself is done by the target's CopyFrom.
            if (targetMaterial == null) { throw new BaseArgumentNullException(A.LN.L(240916)); }

            targetMaterial.CopyFrom(this, cloneTextures);
        }


        /// <summary>
        /// Writes a chunk of the material to an output stream.
        /// </summary>
        /// <param name="inStream">The stream to write to.</param>
        /// <returns>The chunk size in bytes.</returns>
        public virtual int WriteChunk(Stream inStream)
        {
            // set up the encoding as default
            System.Text.Encoding encoding = System.Text.Encoding.Default;
            // set up the BinaryWriter with stream and encoding
            BinaryWriter bw = new BinaryWriter(inStream, encoding);
            // write the settings
            bw.Write((byte)(textureMix * 255.0));
            // Each factor is stored as a byte: 0.5*255 is 127.5, cast to 127, and it reads back as
            // 127/255, about 0.498. A negative normalMapGain does not fit this one-byte encoding.
            bw.Write((byte)(normalMapGain * 255.0));
            // NEW VERSION 2 ADD: save the specular intensity
            bw.Write((float)specularIntensity);

            // return 6 byte length of block
            return 6;
        }

        /// <summary>
        /// Reads a chunk of the material from an input stream.
        /// </summary>
        /// <param name="inStream">The stream to read from.</param>
        /// <param name="dataLen">The length of the chunk to read in bytes.</param>
        /// <returns>True for success, false for error.</returns>
        public virtual bool ReadChunk(Stream inStream, int dataLen)
        {
            // make sure we have something to read
            if (dataLen > 0)
            {
                // set up the encoding as default
                System.Text.Encoding encoding = System.Text.Encoding.Default;
                // set up the BinaryReader with stream and encoding
                var br = new BinaryReader(inStream, encoding);
                // read the settings
                textureMix = br.ReadByte() / 255.0;
                // Short chunks from older files stop early; for example, a one-byte chunk sets
                // only textureMix and leaves the other fields at their current values.
                if (dataLen > 1)
                {
                    normalMapGain = br.ReadByte() / 255.0;
                    // Specular intensity is only read when more than two bytes are present. The
                    // write side uses 6 bytes: 1 + 1 + a 4-byte float.
                    if (dataLen > 2)
                    {
                        // NEW VERSION 2 ADD: load the specular intensity
                        specularIntensity = br.ReadSingle();
                    }
                }
            }

            // This always reports success; a stream that ends too soon makes the reader throw
            // instead.
            return true;
        }


        /// <summary>
        /// Checks whether this material is equal to another material.
        /// Please note that this test does not consider names.
        /// </summary>
        /// <param name="mat">The material you want to check against.</param>
        /// <remarks>This method compares GUIDs for textures and assumes the textures have the same GUIDs if they both exist.</remarks>
        public virtual bool IsEqualTo(IMaterial mat)
        {
            // As the summary above states, this overload does not compare names, because ignoreName
            // is true.
            return this.IsEqualTo(mat, true);
        }

        /// <summary>
        /// See <see cref="IMaterial.IsEqualTo"/>.
        /// </summary>
        /// <param name="mat">The material you want to check against.</param>
        /// <param name="ignoreName">Specifies whether to ignore comparing the material names.</param>
        /// <remarks>This method compares GUIDs for textures and assumes the textures have the same GUIDs if they both exist.</remarks>
        public virtual bool IsEqualTo(IMaterial mat, bool ignoreName)
        {
            // check the type
            if (this.GetType() != mat.GetType()) { return false; }
            // check the name
            if (!ignoreName)
            {
                // Names compare case-sensitively with String.Compare, so "Red" and "red" count as
                // different.
                if (String.Compare(this.Name, mat.Name) != 0) { return false; }
            }
            // check two sided
            if (this.TwoSided != mat.TwoSided) { return false; }
            // check reflectivity
            if (this.IsReflective != mat.IsReflective) { return false; }
            // check texture modulation
            if (this.TextureModulation != mat.TextureModulation) { return false; }
            // check reflection map
            if (this.ReflectionMap != mat.ReflectionMap) { return false; }
            // check base color
            if (this.BaseColor.CompareTo(mat.BaseColor, 1.0 / 256.0) != 0) { return false; }
            // check specular color
            if (this.SpecularColor.CompareTo(mat.SpecularColor, 1.0 / 256.0) != 0) { return false; }
            // check emissive color
            if (this.EmissiveColor.CompareTo(mat.EmissiveColor, 1.0 / 256.0) != 0) { return false; }

            // check diffuse intensity
            if (!Util.NearEqual(this.DiffuseIntensity, mat.DiffuseIntensity, 1.0 / 256.0)) { return false; }
            // check specular intensity
            if (!Util.NearEqual(this.SpecularIntensity, mat.SpecularIntensity, 1.0 / 256.0)) { return false; }
            // check shininess
            if (!Util.NearEqual(this.Shininess, mat.Shininess, 1.0 / 256.0)) { return false; }
            // check emissive intensity
            if (!Util.NearEqual(this.EmissiveIntensity, mat.EmissiveIntensity, 1.0 / 256.0)) { return false; }
            // check transparency
            if (!Util.NearEqual(this.Transparency, mat.Transparency, 1.0 / 256.0)) { return false; }
            // check refraction
            if (!Util.NearEqual(this.Refraction, mat.Refraction, double.Epsilon)) { return false; }
            // check normal map gain
            if (!Util.NearEqual(this.NormalMapGain, mat.NormalMapGain, 1.0 / 256.0)) { return false; }
            // check texture mix
            if (!Util.NearEqual(this.TextureMix, mat.TextureMix, 1.0 / 256.0)) { return false; }

            // check base texture
            if (this.BaseTexture == null)
            {
                // A texture on only one side makes the materials unequal; when both sides have
                // one, only the GUIDs are compared.
                if (mat.BaseTexture != null) { return false; }
            }
            if (this.BaseTexture != null)
            {
                if (mat.BaseTexture == null) { return false; }
            }
            if ((this.BaseTexture != null))
            {
                // Reached only when both sides have a base texture, so mat.BaseTexture is not null
                // here.
                if (this.BaseTexture.GUID != mat.BaseTexture.GUID) { return false; }
            }

            // check normal map
            if (this.NormalMap == null)
            {
                if (mat.NormalMap != null) { return false; }
            }
            if (this.NormalMap != null)
            {
                if (mat.NormalMap == null) { return false; }
            }
            if ((this.NormalMap != null))
            {
                // Reached only when both sides have a normal map.
                if (this.NormalMap.GUID != mat.NormalMap.GUID) { return false; }
            }

            return true;
        }


        /// <summary>
        /// Gets the base color of the material in System.Drawing.Color format.
        /// Values are converted to RGBA format for easy interoperability with the .NET platform.
        /// </summary>
        /// <returns>The base color.</returns>
        public virtual Color GetBaseColor()
        {
            Color color = new Color();
            // The conversion from Color4 is done by Color4.CopyValuesTo.
            baseColor.CopyValuesTo(out color);
            return color;
        }

        /// <summary>
        /// Sets the base color of the material with an input System.Drawing.Color object.
        /// Values are converted to RGBA format for easy interoperability with the .NET platform.
        /// </summary>
        /// <param name="col">The color value.</param>
        /// <remarks>Setting the color this way does not change the explicit transparency of the material
        /// (see <see cref="IMaterial.Transparency"/>). If the color is set with an explicit alpha value, the base the alpha
        /// channel will be used when shading, and will override the <see cref="IMaterial.Transparency"/> property.
        /// The only way to clear such a color is through calling <see cref="IMaterial.SetBaseColor(System.Drawing.Color)"/>.</remarks>
        public virtual void SetBaseColor(Color col)
        {
            // Unlike BaseColor, this path copies without Clip.
            baseColor.CopyValuesFrom(col);
        }

        /// <summary>
        /// Gets the specular color of the material in System.Drawing.Color format.
        /// Values are converted to RGBA format for easy interoperability with the .NET platform.
        /// </summary>
        /// <returns>The specular color.</returns>
        public virtual Color GetSpecularColor()
        {
            Color color = new Color();
            specularColor.CopyValuesTo(out color);
            return color;
        }

        /// <summary>
        /// Sets the specular color of the material with an input System.Drawing.Color object.
        /// Values are converted to RGBA format for easy interoperability with the .NET platform.
        /// </summary>
        /// <param name="col">The color value.</param>
        /// <remarks>Setting the color this way does not change the explicit transparency of the material
        /// (see <see cref="IMaterial.Transparency"/>). If the color is set with an explicit alpha value, the specular color alpha
        /// channel will be used when shading, and will override the <see cref="IMaterial.Transparency"/> property.
        /// The only way to clear such a color is through calling <see cref="IMaterial.SetSpecularColor(System.Drawing.Color)"/>.</remarks>
        public virtual void SetSpecularColor(Color col)
        {
            // Like SetBaseColor, this copies without Clip.
            specularColor.CopyValuesFrom(col);
        }


        /// <summary>
        /// Gets or sets the object reference count. If the reference count is set to 0 or less,
        /// the material is removed from the scene manager.
        /// </summary>
        public virtual int ReferenceCount
        {
            get { return _refCount; }
            set
            {
                _refCount = value;
                if (_refCount <= 0)
                {
                    // Any set to zero or below removes the material, even a set made directly
                    // without releasing first.
                    SceneManager.RemoveMaterial(this);
                }
            }
        }

        #endregion

        #region Finalizer

        /// <summary>
        /// memory manager helper.
        /// </summary>
        ~DefMaterial()
        {
            // remove names from the dictionary as soon as we don't need them.
            Dictionary.RemoveEntries(_nameGuid);

            // The finalizer gives back the texture references this material still holds. It runs
            // on the finalizer thread, so the removal from the scene manager can happen there.
            if (baseTexture != null)
            {
                baseTexture.ReferenceCount--;
            }
            if (normalMap != null)
            {
                normalMap.ReferenceCount--;
            }
            // remove references
            baseTexture = null;
            // Cleared so the references are released only once.
            normalMap = null;
        }

        #endregion
    }
}
