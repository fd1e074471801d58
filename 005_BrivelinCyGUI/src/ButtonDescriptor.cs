/*
 * Holds the settings for one button: an identifying Guid, an image, tool-tip text, a button type,
 * and click and right-click handlers. The constructor rejects an empty Guid or a null image. Every
 * property setter except the one for ButtonType ignores null or empty values and keeps the old
 * value. As a result, a built descriptor always keeps a non-empty Guid and a non-null image.
 */
using System;
using System.Drawing;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI
{
	public class ButtonDescriptor
	{
		#region Private members

		Guid		guid			=	Guid.Empty;
		Image		image			=	null;
		string		toolTip			=	string.Empty;
		/// <summary>
		/// The constructor does not take this value, so it stays CheckButton unless the ButtonType
		/// property is set.
		/// </summary>
		ButtonType	buttonType		=	ButtonType.CheckButton;
		ButtonClickHandler			clickHandler		=	null;
		ButtonRightClickHandler		rightClickHandler	=	null;
		#endregion

		#region Public constructor

		public ButtonDescriptor(Guid		guid, 
								Image		image, 
								string		toolTipText, 
								ButtonClickHandler		clickHandler, 
								ButtonRightClickHandler	rightClickHandler)
		{
			if (guid == Guid.Empty)
				throw new BaseArgumentException(ErrorsStrings.EmptyGuid, ErrorsStrings.ButtonGuidParameter);

			if (image == null)
				throw new BaseArgumentNullException(ErrorsStrings.ButtonImageParameter);

			this.guid				=	guid;
			this.image				=	image;
			// Unlike the ToolTip setter, this accepts null or empty text, and the handlers below
			// may be null.
			this.toolTip			=	toolTipText;
			this.clickHandler		=	clickHandler;
			this.rightClickHandler	=	rightClickHandler;
		}
		#endregion

		#region Public Properties

		public Guid ButtonGuid
		{
			get 
			{ 
				return guid; 
			}
			set 
			{
				// An empty Guid is ignored without an exception, keeping the current value.
				if (value != Guid.Empty)
					this.guid = value;
			}
		}
		public Image ButtonImage
		{
			get 
			{ 
				return this.image; 
			}
			set 
			{ 
				if (value != null)
					this.image = value;
			}
		}
		public string ToolTip
		{
			get 
			{ 
				return this.toolTip; 
			}
			set 
			{ 
				if (value != null && value != string.Empty)
					this.toolTip = value;
			}
		}
		public ButtonType ButtonType
		{
			get 
			{ 
				return this.buttonType; 
			}
			set 
			{
				this.buttonType = value; 
			}
		}
		public ButtonClickHandler ClickHandler
		{
			get 
			{ 
				return this.clickHandler; 
			}
			set 
			{ 
				// Because null is ignored, a handler can be replaced but never cleared through
				// this property.
				if (value != null)
					this.clickHandler = value; 
			}
		}
		public ButtonRightClickHandler RightClickHandler
		{
			get { return this.rightClickHandler; }
			set 
			{ 
				if (value != null)
					this.rightClickHandler = value; 
			}
		}
		#endregion
	}
}
