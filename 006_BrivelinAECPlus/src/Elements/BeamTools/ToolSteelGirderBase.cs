/*
 * Places one steel girder between two picked points. The girder properties are held in a static
 * field, so the series and size chosen carry over to later tool instances. The constructor reads
 * Current, which fills that field from the application's stored BaseSteelGirder properties or from
 * new defaults, and builds the unit-box cursor solid for that series and size. InsertBeam builds
 * the axis from P1 to the current target, confirms through the girder's dialog, inserts a new
 * girder and stores its series and size back. ResetTool clears the points, plane and edge.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using System.Drawing;

using Brivelin.CyCore;
using Application = Brivelin.CyCore.Application;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Tools;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.PrilaZo;
using A;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    public class ToolSteelGirderBase : ToolBeamBase
    {
        /// <summary>
        /// Shared by all instances; SetCurrSeries, SetCurrSize and InsertBeam use it directly,
        /// relying on the constructor having filled it through Current.
        /// </summary>
        private static BaseSteelGirderProperties sCurrentProperties;
        protected int stepCount;
        /// <summary>
        /// Lets the canting in SetReferencePlane run at most once per tool instance.
        /// </summary>
        private bool mEnableCanting = true;

        public ToolSteelGirderBase( Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode )
            :base( doc, foil, undoText, cursor, exclusiveMode )
        {
            Solid s = CreateSteelGirderUnitBox( Current.Series, Current.Size );
            if ( s != null )
                MultiCursor3D.TheUnitBox = s;
        }

        private BaseSteelGirderProperties Current
        {
            get
            {
                if ( sCurrentProperties == null )
                {
                    // Also assigns the inherited mProperties; new default properties are created
                    // only when no BaseSteelGirderProperties are stored.
                    mProperties = ( AECProperties )Application.BaseProps.FindBaseProperties( typeof( BaseSteelGirder ), 0 );
                    sCurrentProperties = mProperties as BaseSteelGirderProperties;
                    if ( sCurrentProperties == null )
                        sCurrentProperties = new BaseSteelGirderProperties( typeof( BaseSteelGirder ), 0, true );
                }
                return sCurrentProperties;
            }
        }

        public void SetCurrSeries( string val )
        {
            sCurrentProperties.Series = val;
        }

        public void SetCurrSize( string val )
        {
            sCurrentProperties.Size = val;
        }

        public override bool ChangeCursorStyle( Keys keyCode )
        {
            // The unit box is rebuilt only when the base made no change, and the method reports a
            // change only if a solid was actually created.
            bool changed = base.ChangeCursorStyle( keyCode );

            if ( !changed )
            {
                Solid s = CreateSteelGirderUnitBox( Current.Series, Current.Size );
                if ( s != null )
                {
                    MultiCursor3D.TheUnitBox = s;
                    changed = true;
                }
            }
            return changed;
        }

        public override Matrix34 GetBeamMatrix(Line3 axis)
        {
            // Applies a translation of minus half the cross-section height along z with the base
            // frame; for example a height of 300 gives -150.
            return Matrix34.Translation( 0, 0, -CrossSectionHeight * 0.5 ) * base.GetBeamMatrix( axis );
        }

        /// <summary>
        /// 最初の点から垂線を設定し、垂線をＺ軸に回転させた位置を始点とした座標系を作る
        /// </summary>
        protected override bool SetReferencePlane( Vector3 point )
        {
            bool retVal = base.SetReferencePlane( point );

            // Runs only at step 1 in a section view, calling Canting twice in this order, and then
            // disables itself.
            if ( stepCount == 1 )
            {   // if not reverse
                if ( mEnableCanting == true )
                {
                    if ( CurrentViewMap.ViewMan is ViewManSection )
                    {
                        // 梁生成軸向きが左右方向になる
                        Canting( 500 );        // canting left or right
                        bool retccc = Canting( 270 );
                        mEnableCanting = false;
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// 梁オブジェクト作成
        /// </summary>
        protected bool InsertBeam()
        {
            try
            {
                // The end point is taken from the current target at the moment of insertion.
                P2 = new Vector3( targetPoint );

                sCurrentProperties.AxisPosture = eAxisPosture.eXPos;
                Line3 axis = new Line3( P1, P2 );
                Matrix34 m = GetBeamMatrix( axis );
                BaseSteelGirderProperties p = sCurrentProperties.Clone() as BaseSteelGirderProperties;
                p.AxisPosture = eAxisPosture.eXPos;



                // A preview girder for the dialog; on OK a new girder is built from the same
                // properties and a recomputed matrix, then inserted under mAecParent when one is
                // set.
                BaseSteelGirder bsg = new BaseSteelGirder( Document, m, AxisLength, p );
                if ( bsg != null )
                {
                    bsg.multiTool3D = this;
                    if ( bsg.ShowDialog( Application.MDIParent as System.Windows.Forms.IWin32Window) == DialogResult.OK )
                    {
                        axis = new Line3( P1, P2 );
                        m = GetBeamMatrix( axis );

                        bsg = new BaseSteelGirder( Document, m, AxisLength, p );
                        if ( mAecParent != null )
                            mAecParent.AddChildElement( bsg, false );
                        bsg.ConstructSolidGeometry();
                        Document.Insert( bsg, foil, SL.L( 216018 ) );    // 鉄骨梁の作成
                        // Carries the inserted girder's series and size into the shared properties
                        // so the next girder starts from them.
                        sCurrentProperties.Series = bsg.SteelProperties.Series;
                        sCurrentProperties.Size = bsg.SteelProperties.Size;
                        return true;
                    }
                }
                return false;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return false;
            }
        }
        /// <summary>
        /// 梁作成メイン
        /// </summary>
        protected bool InsertSteelGirder()
        {
            return InsertBeam();
        }

        /// <summary>
        /// Returns GoOn so a caller can return it directly; the cursor switches to surface picking
        /// for the next first click.
        /// </summary>
        protected Tool.Result ResetTool()
        {
            P1 = null;
            P2 = null;
            P3 = null;
            TargetPoint = null;
            stepCount = 0;
            Poly.Points.Clear();
            MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
            MultiCursor3D.cursorFlags = CursorMulti3DFlags.surfaceUnderCursor;
            Referenceplane = null;
            RefEdge = null;

            return Tool.Result.GoOn;
        }
    }
}
