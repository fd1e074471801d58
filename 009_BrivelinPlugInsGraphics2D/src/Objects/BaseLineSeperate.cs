#define DEBUG_MONITOR

using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

using System.Collections.Generic;

namespace Brivelin.PlugIns.Graphics2D.Objects
{
	// **************************************************************
	/// <summary>
	/// Class representing a base line.
	/// </summary>
	public class BaseLineSeperate : AECElement
	{
		#region Constructor
		// ***********************************************************
		/// <summary>
		/// Creates an instance of a <see cref="BaseLineSeperate"/>.
		/// </summary>
		/// <param name="doc">The document of this element.</param>
		public BaseLineSeperate(Document doc, LineSeperateProperties props) :
			 base(doc)
		{
			// -----------------------------
			// adding the properties
			int idPoint = objectProps.Add(props);
		}
		// ***********************************************************
		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">Another <see cref="BaseLineSeperate"/>.</param>
		public BaseLineSeperate(BaseLineSeperate source) : base(source)
		{
		}
		// ***********************************************************
		public override object Clone()
		{
			return new BaseLineSeperate(this);
		}

		// ***********************************************************
		public override object CloneUndo()
		{
			return new BaseLineSeperate(this);
		}
		#endregion
		// ***********************************************************
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
			case TypeNameCase.Singular:
				return ResourceHelper.GetString("strSeperateLine");

			case TypeNameCase.Plural:
				return ResourceHelper.GetString("strSeperateLines");

			default:
				return ResourceHelper.GetString("strSeperateLine");
			}
		}
		// ***********************************************************
		#region Properties
		/// <summary>
		/// Gets the line separation properties.
		/// </summary>
		public LineSeperateProperties SeperateProps
		{
			get
			{
				return (objectProps.GetTypedObject(typeof(LineSeperateProperties))) as LineSeperateProperties;
			}
		}
		#endregion
		// ***********************************************************
		public static void CutObjects(Tool theTool, LineSeperateProperties properties)
		{
			Document hostDoc = theTool.Document;
			// Floating view managers stay disabled while the lines are edited. The returned flag
			// says whether anything was switched off, and the finally block re-enables them only
			// in that case.
			bool activeChanged = hostDoc.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
			try
			{
				BaseLineSeperate objSeperator = new BaseLineSeperate(hostDoc, properties);

				// get the underlying properties class (the element is merely a container)
				LineSeperateProperties props = objSeperator.SeperateProps;

				// With an empty selection nothing is cut and no undo entry is opened.
				if (props.Objects.Count > 0)
				{
					// get the content to edit
					props.CutLines();

					// write the content back to the proper location
					if (props.ObjectsBuffer.Count > 0)
					{
						// Storage used during operations
						List<SeperatedLine> toBeRemoved = new List<SeperatedLine>();
						List<BaseLine> toBeInserted = new List<BaseLine>();

						// Collect elements that need to be modified and crated
						foreach (SeperatedLine line in props.ObjectsBuffer)
						{
							if (line.theNewElements != null)
							{
								// Entries with no pieces or no original line are skipped. Lines
								// that no separator crosses never reach the buffer at all.
								if (line.theNewElements.Count >= 1 && line.theSeperatedElement != null)
								{
									List<BaseLine> firstElemList = new List<BaseLine>();

									// Create element list, containing the first line element
									firstElemList.Add(line.theNewElements[0]);

									// Save this to process this part separately
									toBeRemoved.Add(new SeperatedLine(firstElemList, line.theSeperatedElement));

									// The first piece replaces the original line, and every later
									// piece becomes a new line. Example: a line crossed at two
									// inner points gives three pieces. Piece 0 reuses the original
									// element, and pieces 1 and 2 are inserted.
									int counter = 0;

									// Get pieces of the splitted parts
									foreach (BaseLine splittedElem in line.theNewElements)
									{
										counter++;

										// The first line is already processed, ignore it
										if (counter != 1)
											toBeInserted.Add(splittedElem);
									}
								}
							}
						}

						string undoName = ResourceHelper.GetString("strSeperateLine");

						// - Delete current selections, but save them before into undo stack
						hostDoc.DocUndoManager.OpenEntry(UndoManager.UndoType.Deleted, undoName);

						// Save the original selected items into undo stack...
						foreach (SeperatedLine line in toBeRemoved)
						{
							bool retVal = hostDoc.DocUndoManager.AddElement(line.theSeperatedElement);
						}

						// Close previous undo entry
						hostDoc.DocUndoManager.CloseEntry();

						// Now remove the original selected items, without extra undos
						foreach (SeperatedLine line in toBeRemoved)
						{
							// Each original is removed and inserted again with NO_UNDO, keeping
							// the same element but with the first piece's end points. Only the two
							// entries opened here record the operation.
							hostDoc.Remove(line.theSeperatedElement, Document.UndoMode.None);

							// If we have spitted something, modify the orignal element to be sure
							// its encaspulated correctly by line.theNewElements[0]
							line.theSeperatedElement.StartPoint = line.theNewElements[0].StartPoint;
							line.theSeperatedElement.EndPoint = line.theNewElements[0].EndPoint;

							// Add the first new element, reusing the updated original seperated element
							hostDoc.InsertExclusively(line.theSeperatedElement, theTool.StartViewMap, Document.UndoMode.None);
						}

						// - Add new elemnts into model, but save them before into undo stack
						hostDoc.DocUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoName);

						// Insert all the splitted parts, while saving them into undo stack...
						foreach (BaseLine toInsert in toBeInserted)
						{
							// Each extra piece is added to the add entry before it is inserted.
							bool retVal = hostDoc.DocUndoManager.AddElement(toInsert);
							hostDoc.InsertExclusively(toInsert, theTool.StartViewMap, Document.UndoMode.None);
						}

						// Close previous undo entry
						hostDoc.DocUndoManager.CloseEntry();
					}
				}
			}
			catch (System.Exception ex)
			{
				// Failures are logged as warnings with only the stack trace and are not rethrown.
				// The caller cannot tell a failed cut from a finished one.
				Logging.Log(null, ex.StackTrace, LoggingType.Warning);
			}
			// Cleanup:
			finally
			{
				if (activeChanged)
				{
					hostDoc.EnableAllViewMans(true);
				}

				// This runs even after an exception, so an entry opened above does not stay open.
				hostDoc.DocUndoManager.CloseEntry();
			}
		}
	}
}
