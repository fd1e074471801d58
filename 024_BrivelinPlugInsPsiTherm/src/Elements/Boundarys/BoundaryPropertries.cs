/*
 * Holds the settings of one thermal boundary: its table entry (type, names, psi and f temperatures
 * and resistances, colour), table index, room number, Fx factor and choice, lettering properties,
 * and a flag saying whether a new calculation is needed. The copy constructor and CopyValuesTo
 * both copy through the private static CopyValuesFrom, and Clone goes through the copy
 * constructor. Serialization writes every field except that flag, and reading falls back to
 * defaults for the keys read inside try blocks. GetNewCalculationIsNecessary compares two
 * instances on their numeric temperature, resistance and Fx factor values, and ReadDefaults and
 * WriteDefaults exchange TakeFx with a configuration category.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Windows.Forms;

using Brivelin.PrilaZo.Configuration;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;

using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Utils;

namespace Brivelin.PlugIns.PsiTherm.Elements.Boundarys
{
    [Serializable]
    public class BoundaryPropertries : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// The boundary entry with type, names, temperatures, resistances and colour, exposed
        /// through Data, BoundType, BoundColor and PsiTemp.
        /// </summary>
        private Boundary4108Entry data = new Boundary4108Entry();
        private int tableIndex;
        private int roomNumber;

        /// <summary>
        /// Starts at 1 and is also restored as 1 when a stream lacks the factorFx key.
        /// </summary>
        private double factorFx = 1;

        /// <summary>
        /// Starts at -1 for new instances but becomes 0 when read from a stream without the fxIndex
        /// key.
        /// </summary>
        private int fxIndex = -1;

        private bool takeFx = false;
        private BoundaryDrawProperties letteringProps = new BoundaryDrawProperties();

        /// <summary>
        /// Starts true and is never serialized, so every loaded instance starts with it set; copies
        /// take the source's value.
        /// </summary>
        private bool newCalculationIsNecessary = true;


        /// <summary>
        /// Only the boundary type is set here; all other entry values keep their defaults.
        /// </summary>
        public BoundaryPropertries(Type baseObjectType, int subType, BoundaryType boundType) : base(baseObjectType, subType)
        {
            data.type = boundType;
        }

        /// <summary>
        /// Copies every field of this class from source, including the calculation flag.
        /// </summary>
        public BoundaryPropertries(BoundaryPropertries source) : base(source)
        {
            CopyValuesFrom(this, source);
        }

        /// <summary>
        /// The type, names, temperatures, resistances, colour and table index must be present or
        /// reading fails. The keys read inside try blocks fall back when missing: roomNumber stays
        /// 0, factorFx becomes 1, fxIndex 0, takeFx false, and letteringProps a new default
        /// instance.
        /// </summary>
        protected BoundaryPropertries(SerializationInfo info, StreamingContext context) : base(info,context)
        {
            data.type = (BoundaryType)info.GetValue("boundType", typeof(BoundaryType));
            data.name = (string)info.GetValue("name", typeof(string));
            data.name2 = (string)info.GetValue("name2", typeof(string));
            data.psiTemp = (double)info.GetValue("psiTemp", typeof(double));
            data.psiRs = (double)info.GetValue("psiRs", typeof(double));
         
            data.fTemp = (double)info.GetValue("fTemp", typeof(double));
            data.fRs = (double)info.GetValue("fRs", typeof(double));
         
            data.color = (Color)info.GetValue("color", typeof(Color));

            tableIndex = (int)info.GetValue("tableIndex", typeof(int));
            try
            {
                roomNumber = (int)info.GetValue("roomNumber", typeof(int));
            }
            catch
            {

            }
            try
            {
                factorFx = (double)info.GetValue("factorFx", typeof(double));
            }
            catch
            {
                factorFx = 1;
            }

            try
            {
                fxIndex = (int)info.GetValue("fxIndex", typeof(int));
            }
            catch
            {
                fxIndex = 0;
            }

            try
            {
                takeFx = (bool)info.GetValue("takeFx", typeof(bool));
            }
            catch
            {
                takeFx = false;
            }

            try
            {
                letteringProps = (BoundaryDrawProperties)info.GetValue("letteringProps", typeof(BoundaryDrawProperties));
            }
            catch
            {
                letteringProps = new BoundaryDrawProperties();
            }

        }

        public bool NewCalculationIsNecessary
        {
            get
            {
                return newCalculationIsNecessary;
            }

            set
            {
                this.newCalculationIsNecessary = value;
            }
        }


        /// <summary>
        /// The type is written under both boundType and type, though the reading constructor only
        /// uses boundType. newCalculationIsNecessary is not written.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("boundType", data.type);
            info.AddValue("type", data.type);
            info.AddValue("name", data.name);
            info.AddValue("name2", data.name2);

            info.AddValue("psiTemp", data.psiTemp);
            info.AddValue("psiRs", data.psiRs);

            info.AddValue("fTemp", data.fTemp);
            info.AddValue("fRs", data.fRs);

            info.AddValue("color", data.color);
            info.AddValue("factorFx", factorFx);

            info.AddValue("tableIndex", tableIndex);
            info.AddValue("roomNumber", roomNumber);

            info.AddValue("letteringProps", letteringProps);

            info.AddValue("fxIndex", fxIndex);
            info.AddValue("takeFx", takeFx);
        }

        public override object Clone()
        {
            return new BoundaryPropertries(this);
        }

        /// <summary>
        /// The lettering values are copied into the destination's existing letteringProps object
        /// rather than sharing the source's object, and the entry is copied through its own
        /// CopyValuesFrom.
        /// </summary>
        private static void CopyValuesFrom(BoundaryPropertries destination, BoundaryPropertries source)
        {
            destination.data.CopyValuesFrom(source.data);
            destination.tableIndex = source.tableIndex;
            destination.roomNumber = source.roomNumber;
            destination.factorFx = source.factorFx;
            destination.fxIndex = source.fxIndex;
            destination.takeFx = source.takeFx;
            destination.letteringProps.CopyValuesLocalFrom(source.letteringProps);
            destination.newCalculationIsNecessary = source.newCalculationIsNecessary;

        }

        /// <summary>
        /// A null destination and a destination of another type both throw, while copying onto
        /// itself does nothing. Base values are copied before the fields of this class.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException(StringsPsiTherm.S26066);

            if (destination == this) return;

            BoundaryPropertries peerDestination = destination as BoundaryPropertries;
            if (peerDestination == null)
                throw new BaseArgumentException(StringsPsiTherm.S74779, StringsPsiTherm.S26066);

            base.CopyValuesTo(destination);
            CopyValuesFrom(peerDestination, this);
        }

        /// <summary>
        /// Errors from restoring base references are logged and not rethrown.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Fires the adding and the added events back to back with the same arguments and always
        /// returns true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(e);
            FireAddedDialogPages(e);

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Sets TakeFx from the Fx option when the option exists and holds a value. Returns true
        /// whenever a category exists, even if the option is missing, and false without a category
        /// or on a logged exception; a stored value that is not a bool throws in the cast and ends
        /// there.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory cat = eventArgs.ConfigCategory;
                if (cat != null)
                {
                    CyConfigOption opt = cat.Options[StringsPsiTherm.StrFxValue, false];
                    if (opt != null)
                    {
                        if (opt.Value != null)
                        {
                            this.TakeFx = (bool)opt.Value;
                        }
                    }

                    return true;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }

        }

        /// <summary>
        /// Fetches the option with true instead of false as the second argument, and stores TakeFx
        /// only when the option already holds a value; the return values follow ReadDefaults.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory cat = eventArgs.ConfigCategory;
                if (cat != null)
                {
                    CyConfigOption opt = cat.Options[StringsPsiTherm.StrFxValue, true];
                    if (opt != null)
                    {
                        if (opt.Value != null)
                        {
                            opt.Value = this.TakeFx;
                        }
                    }

                    return true;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        #endregion

        public BoundaryType BoundType
        {
            get { return data.type; }
        }

        public Color BoundColor
        {
            get { return data.color; }
        }

        public int RoomNumber
        {
            set { roomNumber = value; }
            get { return roomNumber; }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strFactorFx", AssignablePropertyType.Simple)]
        public double FactorFx
        {
            get
            {
                return factorFx;
            }

            set
            {
                factorFx = value;
            }
        }

        public int FxIndex
        {
            get
            {
                return fxIndex;
            }

            set
            {
                fxIndex = value;
            }
        }

        public bool TakeFx
        {
            get
            {
                return takeFx;
            }

            set
            {
                takeFx = value;
            }
        }

       

        public double PsiTemp
        {
            get
            {
                return data.psiTemp;
            }

           
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strBoundaryData", AssignablePropertyType.Simple)]
        public Boundary4108Entry Data
        {
            get
            {
                return data;
            }
        }

        public int TableIndex
        {
            get
            {
                return tableIndex;
            }

            set
            {
                tableIndex = value;
            }
        }

        /// <summary>
        /// Reads and writes straight through to the current lettering properties object.
        /// </summary>
        public bool WithCustomizeLettering
        {
            get
            {
                return letteringProps.WithCustomizeLettering;
            }
            set
            {
                letteringProps.WithCustomizeLettering = value;
            }
        }
        /// <summary>
        /// The setter replaces the lettering object itself, unlike CopyValuesFrom, which copies
        /// values into the existing one.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strBoundaryDrawProperties", AssignablePropertyType.Composite)]
        public BoundaryDrawProperties LetteringProps
        {
            get
            {
                return letteringProps;
            }
            set
            {
                letteringProps = value;
            }
        }
        #region Methods


        /// <summary>
        /// Returns true when psiTemp, psiRs, fTemp, fRs or factorFx differs from buffer by more
        /// than 0.00001; names, colour, type, indices and TakeFx are not compared. Example: fRs
        /// 0.13 against 0.130005 differs by 0.000005 and gives false, while against 0.1301 it
        /// differs by 0.0001 and gives true.
        /// </summary>
        public bool GetNewCalculationIsNecessary(BoundaryPropertries buffer)
        {
            if (Math.Abs(buffer.data.psiTemp - this.data.psiTemp) > 0.00001) return true;
            if (Math.Abs(buffer.data.psiRs - this.data.psiRs) > 0.00001) return true;

            if (Math.Abs(buffer.data.fTemp - this.data.fTemp) > 0.00001) return true;
            if (Math.Abs(buffer.data.fRs - this.data.fRs) > 0.00001) return true;

            if (Math.Abs(buffer.factorFx - this.factorFx) > 0.00001) return true;

            return false;
        }
        public void SetLettering2(int index, int num)
        {
         

        }
    }

        #endregion
}
