namespace Brivelin.CyGUI.Base
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Runtime.Serialization;

    using Brivelin.CyMath;
    using Brivelin.PrilaZo;

    /// <summary>
    /// Window placement settings that can be copied, compared and serialized. Validate must run
    /// before the values are applied, so a restored window keeps a minimum size and stays reachable
    /// on screen.
    /// </summary>
    [Serializable]
    public class CyFormProps : ICyFormProps, ISerializable
    {
        // Private members
        private int formNormalLeft;
        private int formNormalTop;
        private int formNormalWidth;
        private int formNormalHeight;
        private int formIconizedLeft;
        private int formIconizedTop;
        private FormWindowState formState;
        private bool visible;

        /// <summary>
        /// MinNormalHeight is the minimum normal height and MinNormalWidth the minimum normal width, both in pixels. They are
        /// applied by Validate.
        /// </summary>
        private const int MinNormalHeight = 100;
        private const int MinNormalWidth = 100;
        /// <summary>
        /// ProbeOffsetX and ProbeOffsetY are the horizontal and vertical offsets added to the stored corner before it is
        /// tested against the validation area.
        /// </summary>
        private const int ProbeOffsetX = 10;
        private const int ProbeOffsetY = 10;

        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="CyFormProps"/> class.
        /// </summary>
        public CyFormProps()
        {
            this.formNormalLeft = 0;
            this.formNormalTop = 0;
            this.formNormalWidth = 0;
            this.formNormalHeight = 0;
            this.formIconizedLeft = 0;
            this.formIconizedTop = 0;
            // A fresh instance has zero size and position. Validate raises the size to MinNormalHeight by MinNormalWidth once
            // the state is normal.
            this.formState = FormWindowState.Normal;
            this.visible = true;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CyFormProps"/> class.
        /// </summary>
        /// <param name="source">The source.</param>
        public CyFormProps(CyFormProps source)
        {
            // A null source throws NullReferenceException here. CopyValuesFrom, by contrast,
            // rejects null with an argument exception.
            this.formNormalLeft = source.formNormalLeft;
            this.formNormalTop = source.formNormalTop;
            this.formNormalWidth = source.formNormalWidth;
            this.formNormalHeight = source.formNormalHeight;
            this.formIconizedLeft = source.formIconizedLeft;
            this.formIconizedTop = source.formIconizedTop;
            this.formState = source.formState;
            this.visible = source.visible;
        }
        protected CyFormProps(SerializationInfo info, StreamingContext context)
        {
            // Any missing or mistyped member before visible stops reading at that point. The
            // fields read so far keep their values, the rest stay at zero, the window is treated
            // as visible, and the error is only logged, not thrown.
            try
            {
                this.formNormalLeft = info.GetInt32("formNormalLeft");
                this.formNormalTop = info.GetInt32("formNormalTop");
                this.formNormalWidth = info.GetInt32("formNormalWidth");
                this.formNormalHeight = info.GetInt32("formNormalHeight");
                this.formIconizedLeft = info.GetInt32("formIconizedLeft");
                this.formIconizedTop = info.GetInt32("formIconizedTop");
                this.formState = (FormWindowState)info.GetValue("formState", typeof(FormWindowState));
                // Data written without a visible entry makes GetBoolean throw. The window is then
                // treated as visible, so this inner catch keeps the outer handler from logging an
                // error.
                try
                {
                    this.visible = info.GetBoolean("visible");
                }
                catch
                {
                    this.visible = true;
                }
            }
            catch (Exception exc)
            {
                Logging.Log(this, "Error deserializing member.", exc, LoggingType.Error);
                this.visible = true;
            }
        }
        /// <summary>
        /// Empty form properties.
        /// </summary>
        public static CyFormProps Empty = new CyFormProps();

        // Functions

        /// <summary>
        /// Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"/> with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        /// <exception cref="T:System.Security.Permissions.SecurityPermission">
        /// 	<see cref="F:System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter"/>
        /// </exception>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("formNormalLeft", this.formNormalLeft);
            info.AddValue("formNormalTop", this.formNormalTop);
            info.AddValue("formNormalWidth", this.formNormalWidth);
            info.AddValue("formNormalHeight", this.formNormalHeight);
            info.AddValue("formIconizedLeft", this.formIconizedLeft);
            info.AddValue("formIconizedTop", this.formIconizedTop);
            // The state is stored as an enum object and read back with GetValue and a cast. Both
            // sides must keep this form.
            info.AddValue("formState", this.formState);
            info.AddValue("visible", this.visible);
        }

        // Properties

        /// <summary>
        /// Formulaire: Etat du formulaire.
        /// </summary>
        public int WindowState
        {
            // No range check is done. Any int is cast to FormWindowState, including values that
            // are not defined by the enum.
            get { return (int)this.formState; }
            set { this.formState = (FormWindowState)value; }
        }

        /// <summary>
        /// Formulaire en forme iconique: Position Y du formulaire.
        /// </summary>
        public int IconizedTop
        {
            get { return this.formIconizedTop; }
            set { this.formIconizedTop = value; }
        }

        /// <summary>
        /// Formulaire en forme iconique: Position X du formulaire.
        /// </summary>
        public int IconizedLeft
        {
            get { return this.formIconizedLeft; }
            set { this.formIconizedLeft = value; }
        }

        /// <summary>
        /// Formulaire en forme normale: Position Y du formulaire.
        /// </summary>
        public int NormalTop
        {
            get { return this.formNormalTop; }
            set { this.formNormalTop = value; }
        }

        /// <summary>
        /// Formulaire en forme normale: Position X du formulaire.
        /// </summary>
        public int NormalLeft
        {
            get { return this.formNormalLeft; }
            set { this.formNormalLeft = value; }
        }

        /// <summary>
        /// Formulaire en forme normale: Longeur du formulaire.
        /// </summary>
        public int NormalWidth
        {
            get { return this.formNormalWidth; }
            set { this.formNormalWidth = value; }
        }

        /// <summary>
        /// Formulaire en forme normale: Hauteur du formulaire.
        /// </summary>
        public int NormalHeight
        {
            get { return this.formNormalHeight; }
            set { this.formNormalHeight = value; }
        }

        /// <summary>
        /// Si le formulaire est visible.
        /// </summary>
        public bool Visible
        {
            get { return this.visible; }
            set { this.visible = value; }
        }

        /// <summary>
        /// Copies the values to another instance.
        /// </summary>
        /// <param name="destination">The destination.</param>
        /// <exception cref="T:ArgumentNullException"></exception>
        public void CopyValuesTo(CyFormProps destination)
        {
            if (destination == null) throw new BaseArgumentNullException("destination");
            // Copying onto itself would change nothing, so the method returns early.
            if (destination == this) return;

            // Copy the values
            destination.formNormalLeft = this.formNormalLeft;
            destination.formNormalTop = this.formNormalTop;
            destination.formNormalWidth = this.formNormalWidth;
            destination.formNormalHeight = this.formNormalHeight;
            destination.formIconizedLeft = this.formIconizedLeft;
            destination.formIconizedTop = this.formIconizedTop;
            destination.formState = this.formState;
            destination.visible = this.visible;
        }

        /// <summary>
        /// Copie les valeurs à partir d'un autre objet.
        /// </summary>
        /// <param name="source">The source.</param>
        /// <exception cref="T:ArgumentNullException"></exception>
        public void CopyValuesFrom(CyFormProps source)
        {
            if (source == null) throw new BaseArgumentNullException("source");
            if (source == this) return;

            // The copy is done by CopyValuesTo, so both directions always copy the same set of
            // fields.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Valide l'espace productif de la fenêtre.
        /// </summary>
        /// <param name="validationArea">Espace de validation.</param>
        public void Validate(Rectangle validationArea)
        {
            // Si la fenetre est maximisé, on ne touche a rien
            if (this.formState == FormWindowState.Maximized)
                return;

            // Si la fenetre est normale, on corrige sa taille
            if (this.formState == FormWindowState.Normal)
            {
                // The minimum size is enforced only in the normal state. A minimized window keeps
                // whatever normal size was saved, even zero, until Validate runs again while the
                // state is normal.
                this.formNormalHeight = Util.Max(this.formNormalHeight, MinNormalHeight);
                this.formNormalWidth = Util.Max(this.formNormalWidth, MinNormalWidth);
            }

            // Si on n'a pas validé d'espace
            if (validationArea == Rectangle.Empty)
                return;

            // Determine le point d'origine de la fenetre
            Point pointOrigine;
            if (this.formState == FormWindowState.Minimized)
            {
                // The probe point lies ProbeOffsetX and ProbeOffsetY pixels inside the stored corner. A window whose
                // corner sits just off the area, for example at left -5, top 20 inside an area
                // starting at 0,0, is therefore moved, because its probe point is 5,30. A corner
                // exactly on the area edge gives a probe point inside, so it is kept.
                pointOrigine = new Point(this.formIconizedLeft + ProbeOffsetX, this.formIconizedTop + ProbeOffsetY);
            }
            else
            {
                pointOrigine = new Point(this.formNormalLeft + ProbeOffsetX, this.formNormalTop + ProbeOffsetY);
            }

            // Si le boundsRect ne contient pas le point d'origne... on le repositionne
            if (!validationArea.Contains(pointOrigine))
            {
                if (this.formState == FormWindowState.Minimized)
                {
                    // A minimized window is moved by its iconized position only. The normal
                    // position is left as it is, so restoring the window later uses the stored
                    // normal bounds unchanged.
                    this.formIconizedLeft = validationArea.Left;
                    this.formIconizedTop = validationArea.Top;
                }
                else
                {
                    this.formNormalLeft = validationArea.Left;
                    this.formNormalTop = validationArea.Top;
                }
            }
        }

        /// <summary>
        /// Serves as a hash function for a particular type.
        /// </summary>
        /// <returns>
        /// A hash code for the current <see cref="T:System.Object"/>.
        /// </returns>
        public override int GetHashCode()
        {
            // Visible is left out of the hash but is compared in Equals. Objects that are equal
            // still hash alike, because equality needs every hashed field to match.
            return this.formNormalLeft ^ this.formNormalTop ^ this.formNormalWidth ^ this.formNormalHeight ^
                this.formIconizedLeft ^ this.formIconizedTop ^ (int)this.formState;
        }

        /// <summary>
        /// Determines whether the specified <see cref="T:System.Object"/> is equal to the current <see cref="T:System.Object"/>.
        /// </summary>
        /// <param name="obj">The <see cref="T:System.Object"/> to compare with the current <see cref="T:System.Object"/>.</param>
        /// <returns>
        /// true if the specified <see cref="T:System.Object"/> is equal to the current <see cref="T:System.Object"/>; otherwise, false.
        /// </returns>
        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            CyFormProps f = obj as CyFormProps;
            // The formNormalTop test appears twice, but this does not change the result.
            return (f != null && f.formNormalLeft == this.formNormalLeft && f.formNormalTop == this.formNormalTop &&
                f.formNormalTop == this.formNormalTop && f.formNormalWidth == this.formNormalWidth && f.formNormalHeight == this.formNormalHeight &&
                f.formIconizedLeft == this.formIconizedLeft && f.formIconizedTop == this.formIconizedTop && f.formState == this.formState &&
                f.visible == this.visible);
        }

    
        /// <summary>
        /// Compares the CyFormProps objects.
        /// </summary>
        /// <param name="formProps1">The form props1.</param>
        /// <param name="formProps2">The form props2.</param>
        /// <returns></returns>
        public static bool operator ==(CyFormProps formProps1, CyFormProps formProps2)
        {
            // If both are null, or both are same instance, return true.
            if (ReferenceEquals(formProps1, formProps2))
            {
                return true;
            }
            // If one is null, but not both, return false.
            if ((object)formProps1 == null || (object)formProps2 == null)
            {
                return false;
            }

            return formProps1.Equals(formProps2);
        }

        /// <summary>
        /// Checks if the CyFormProps objects differ.
        /// </summary>
        /// <param name="formProps1">The form props1.</param>
        /// <param name="formProps2">The form props2.</param>
        /// <returns></returns>
        public static bool operator !=(CyFormProps formProps1, CyFormProps formProps2)
        {
            return !(formProps1 == formProps2);
        }
    }
}
