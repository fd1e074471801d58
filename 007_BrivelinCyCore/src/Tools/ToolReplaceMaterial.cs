/*
 * Copies a material, or only its texture, from one picked surface onto another in a 3D view. The
 * first successful click stores the material under the cursor and its world transform as the
 * source. Each later click finds the object and material under the cursor and asks the document to
 * replace that material with the source. Clicks outside a 3D view, or with nothing under the
 * cursor, beep and leave the state unchanged. The status bar shows the first or second prompt
 * depending on whether a source has been picked.
 */
using System.Windows.Forms;

using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Win32;
using Brivelin.MeltaBex.Public;

using Cursor = Brivelin.CyCore.Cursors.Cursor;
using UA = Brivelin.CyCore.UserAssist;

namespace Brivelin.CyCore.Tools
{
	/// <summary>
	/// Tool <b>ToolReplaceMaterial</b> replaces the material of
	/// one object with that of a second object.
	/// </summary>
	public class ToolReplaceMaterial : ToolOnePoint
	{
		/// <summary>
		/// Source material from the first click; once set, it is used for every later click of this
		/// tool.
		/// </summary>
		protected IMaterial visuMaterial;
		/// <summary>
		/// World transform of the source material, passed on only when Shift alone is held.
		/// </summary>
		private Transform3D _sourceTransform;
		protected bool textureOnly;

		/// <summary>
		/// Creates a ToolReplaceMaterial object with the given document.
		/// </summary>
		public ToolReplaceMaterial(Document doc, BFoil foil, string undoText, Cursor cursor,
			ExclusiveMode exclusiveMode, bool textureOnly)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
			this.textureOnly = textureOnly;
			if (cursor == null)
			{
				this.cursor = new CursorMaterial(this);
			}

			restrictToWorkingPlane = false;
		}

		/// <summary>
		/// Called when the tool is finished and transferred a point.
		/// Determines the associated object and replaces the material.
		/// </summary>
		protected override Result TransferPoint(Vector3 point)
		{
			base.TransferPoint(point);
			var viewMap = currentViewMap as ViewMap3D;
			if (viewMap == null)
			{
				User32Api.MessageBeep(User32Api.MessageBeepType.MB_ICONEXCLAMATION);
				return Result.GoOn;
			}

			Transform3D matWorld = null;
			// matWorld receives the hit material's world transform through the ref parameter.
			var mat = viewMap.MaterialUnderCursor(currentPixPoint, ref matWorld);
			if (mat == null)
			{
				User32Api.MessageBeep(User32Api.MessageBeepType.MB_ICONEXCLAMATION);
				return Result.GoOn;
			}

			// The first pick ends here, so that click changes nothing in the document.
			if (visuMaterial == null)
			{
				visuMaterial = mat;
				_sourceTransform = matWorld;
				return Result.GoOn;
			}

            ObjectDetectionArgs args = new ObjectDetectionArgs();
            var baseObject = (BaseObject)viewMap.ObjectUnderCursor(currentPixPoint, args);

			if (baseObject == null)
			{
				User32Api.MessageBeep(User32Api.MessageBeepType.MB_ICONEXCLAMATION);
				return Result.GoOn;
			}

			// The modifier tests use equality, so Shift must be the only modifier held for the
			// transforms to be passed; Shift together with Control passes null for both.
			if (!textureOnly)
			{
				document.ReplaceMaterialOnBaseObject(baseObject, mat, visuMaterial,
					args.HitPosition, Control.ModifierKeys == Keys.Shift ? matWorld : null, Control.ModifierKeys == Keys.Shift ? _sourceTransform : null, true);
			}
			else
			{
				// For textures the fifth argument is false only when Control alone is held.
				document.ReplaceTextureOnBaseObject(baseObject, mat, visuMaterial.BaseTexture,
					args.HitPosition, !(Control.ModifierKeys == Keys.Control), Control.ModifierKeys == Keys.Shift ? matWorld : null, Control.ModifierKeys == Keys.Shift ? _sourceTransform : null, true);
			}
			return Result.GoOn;
		}


		/// <summary>
		/// Sets the text for the statusbar.
		/// </summary>
		public override void SetStatusbarText()
		{
			if (visuMaterial == null)
			{
                if (textureOnly)
                    Application.StatusbarText = ResourceHelper.GetString(UA.SetTexture1);
                else
                    Application.StatusbarText = ResourceHelper.GetString(UA.SetMaterial1);
			}
			else
			{
                if (textureOnly)
                    Application.StatusbarText = ResourceHelper.GetString(UA.SetTexture2);
                else
                    Application.StatusbarText = ResourceHelper.GetString(UA.SetMaterial2);
			}
		}
	}
}
