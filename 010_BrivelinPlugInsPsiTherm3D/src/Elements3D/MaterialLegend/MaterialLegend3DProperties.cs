/*
 * Holds the layout sizes of a 3D material legend on top of the shared element properties: column
 * header size, text size, two column widths and total height. It moves these sizes between
 * instances, serialization streams and the configuration store. Cloning and the copy constructor
 * both go through CopyValuesToImpl, so a new field must be added there, in GetObjectData and in
 * the deserialization constructor under the same key. ReadDefaults and WriteDefaults exchange four
 * of the sizes with a config category; Height is not part of that exchange, and the placing tool
 * recomputes it from the number of materials. Dialog page handling only raises the page events for
 * subscribers.
 */
using System;
using Brivelin.CyAEC.Elements;
using System.Runtime.Serialization;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PlugIns.PsiTherm3D.Utils;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend
{
    [Serializable]
    public class MaterialLegend3DProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Field initializers run before any constructor body, so these defaults are what remains
        /// whenever a stream or config category does not supply a value.
        /// </summary>
        private double columnHeaderSize = 0.08;
        private double textSize = 0.05;
        private double materialColumnWidth = 1.4;
        private double lambdaColWidth = 0.6;
        private double height = 0.08;

        /// <summary>
        /// Creates an instance with the default sizes for the given element type and sub type; the
        /// placing tool uses this when no registered base properties are found.
        /// </summary>
        public MaterialLegend3DProperties( Type baseObjectType, int subType )
            : base( baseObjectType, subType )
        {
        }

        /// <summary>
        /// The base copies the shared properties first, then the private CopyValuesToImpl copies
        /// the five sizes from source into this new instance.
        /// </summary>
        public MaterialLegend3DProperties( MaterialLegend3DProperties source )
            : base( source )
        {
            source.CopyValuesToImpl( this );
        }

        protected MaterialLegend3DProperties( SerializationInfo info, StreamingContext context )
            : base( info, context )
        {
            // Keys are read in this order and GetValue throws on a missing key. A stream without
            // Height keeps the four values already read while Height stays at its default; an
            // earlier missing key also leaves every later size at its default.
            try
            {
                TextSize = (double)info.GetValue( "TextSize", typeof( double ) );
                ColumnHeaderSize = (double)info.GetValue( "ColumnHeaderSize", typeof( double ) );
                LambdaColWidth = (double)info.GetValue( "LambdaColWidth", typeof( double ) );
                MaterialColumnWidth = (double)info.GetValue( "MaterialColumnWidth", typeof( double ) );
                Height = (double)info.GetValue("Height", typeof(double));
            }
            catch( Exception e )
            {
                // The failure is logged and swallowed, so the object is still constructed with
                // whatever values were read before it.
                Logging.Log( this, e.StackTrace, LoggingType.Fatal );
            }
        }

        public double ColumnHeaderSize
        {
            get
            {
                return columnHeaderSize;
            }
            set
            {
                columnHeaderSize = value;
            }
        }

      public double TextSize
      {
         get
         {
            return textSize;
         }
         set
         {
            textSize = value;
         }
      }

        public double MaterialColumnWidth
        {
            get
            {
                return materialColumnWidth;
            }
            set
            {
                materialColumnWidth = value;
            }
        }

        public double LambdaColWidth
        {
            get
            {
                return lambdaColWidth;
            }
            set
            {
                lambdaColWidth = value;
            }
        }

        public double Height
        {
            get { return height; }
            set { height = value; }
        }

        #region ISerializable Members

        /// <summary>
        /// Writes the same keys the deserialization constructor reads; names must stay in step with
        /// it.
        /// </summary>
        public override void GetObjectData( SerializationInfo info, StreamingContext context )
        {
            base.GetObjectData( info, context );

            info.AddValue( "TextSize", textSize );
            info.AddValue( "ColumnHeaderSize", columnHeaderSize );
            info.AddValue( "MaterialColumnWidth", materialColumnWidth );
            info.AddValue( "LambdaColWidth", lambdaColWidth );
            info.AddValue( "Height", height );
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Goes through the copy constructor, so the result carries its own copy of all five sizes.
        /// </summary>
        public override object Clone()
        {
            return new MaterialLegend3DProperties( this );
        }

        /// <summary>
        /// Copies the fields directly rather than through the setters; both cloning and
        /// CopyValuesTo rely on it for this class's own values.
        /// </summary>
        private void CopyValuesToImpl( MaterialLegend3DProperties destination )
        {
            destination.height = this.height;
            destination.textSize = this.textSize;
            destination.lambdaColWidth = this.lambdaColWidth;
            destination.columnHeaderSize = this.columnHeaderSize;
            destination.materialColumnWidth = this.materialColumnWidth;
        }

        #endregion

        #region ICopyable Members

        /// <summary>
        /// Kopiert Eigenschaftswerte aus 'this' nach 'destination'
        /// </summary>
        /// <param name="destination"></param>
        public override void CopyValuesTo( CyDialogData destination )
        {
            if( destination == null ) throw new BaseArgumentNullException( "destination" );
            if( destination == this ) return;

            // A destination of a different type yields null and is rejected by the null check.
            MaterialLegend3DProperties p = destination as MaterialLegend3DProperties;
            if( p == null ) throw new BaseArgumentException( "Invalid type", "destination" );

            // The base part is copied first, then this class's sizes; copying onto itself has
            // already returned above.
            base.CopyValuesTo( destination );
            this.CopyValuesToImpl( p );

        }

        #endregion

        #region IReconstructable Members

        /// <summary>
        /// Only delegates to the base, logging any exception instead of letting it escape the
        /// reconstruction pass.
        /// </summary>
        public override void OnReconstructReferences()
        {

            try
            {
                base.OnReconstructReferences();

            }
            catch( Exception e )
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal );
            }
        }

        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Adds no pages of its own: it raises the adding and added events with the same arguments
        /// so subscribers can insert pages, and it always reports success.
        /// </summary>
        public bool AddDialogPages( CyDialogPageArgs args )
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs( args );

            FireAddingDialogPages( eventArgs );
            FireAddedDialogPages( eventArgs );

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Each of four sizes is passed by ref so the helper can overwrite the field with the
        /// configured value. Returns true when a category was present, and false when it is null or
        /// reading throws.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {

            try
            {
                bool res = false;
                
                CyConfigCategory configCategory = eventArgs.ConfigCategory;
                if( configCategory != null )
                {
                
                    PsiTherm3DUtils.GetConfigValueDouble( configCategory, "TextSize", ref textSize );
                    PsiTherm3DUtils.GetConfigValueDouble( configCategory, "ColumnHeaderSize", ref columnHeaderSize );
                    PsiTherm3DUtils.GetConfigValueDouble( configCategory, "MaterialColumnWidth", ref materialColumnWidth );
                    PsiTherm3DUtils.GetConfigValueDouble( configCategory, "LambdaColWidth", ref lambdaColWidth );

                    res = true;
                }

                return res;

            }
            catch( Exception e )
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal );
                return false;
            }
            
        }

        /// <summary>
        /// Stores the same four sizes as ReadDefaults; returns false when there is no config
        /// category or writing throws.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
            
                CyConfigCategory configCategory = eventArgs.ConfigCategory;
                if( configCategory != null )
                {

                
                    PsiTherm3DUtils.SetConfigValueDouble( configCategory, "TextSize", textSize );
                    PsiTherm3DUtils.SetConfigValueDouble( configCategory, "ColumnHeaderSize", columnHeaderSize );
                    PsiTherm3DUtils.SetConfigValueDouble( configCategory, "MaterialColumnWidth", materialColumnWidth );
                    PsiTherm3DUtils.SetConfigValueDouble( configCategory, "LambdaColWidth", lambdaColWidth );
                    return true;
                
                }

                return false;

            }
            catch( Exception e )
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal );
                return false;
            }
        }

        #endregion
    }
}
