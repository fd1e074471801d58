using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.Reflection;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex;
using Brivelin.CyMath;

using DortaRo.Elements;


namespace DortaRo
{
	/// <summary>
	/// Argumente die DortaRoEvents mitgegeben werden können.
	/// </summary>
	public class DortaRoEventArgs
	{
		/// <summary>
		/// Eine detaillierte Beschreibung des Events.
		/// </summary>
		public DortaRoEventDescription description;
		/// <summary>
		/// Der Sender, der das Event ausgelöst hat.
		/// </summary>
		public object sender;
		/// <summary>
		/// Die Daten die mitgeliefert wurden.
		/// </summary>
		public object data;

		/// <summary>
		/// Konstruktor, wird von der Bibliothek während der Ausführung automatisch erzeugt und verwaltet.
		/// Sie müssen diesen Konstruktor daher nicht Verwenden.
		/// 
		/// Parameter (Bezüglich der Klassenmitglieder) :
		/// description : Legt die Beschreibung fest.
		/// sender : Das Objekt, das den Event ausgelöst hat. (Also von Ihrem Programm unabhängig.)
		/// data : weitere Daten.
		/// 
		/// </summary>
		public DortaRoEventArgs(DortaRoEventDescription description, object sender, object data)
		{
			this.description = description;
			this.sender = sender;
			this.data = data;
		}
	}

	/// <summary>
	/// Die Hauptklasse um auf Events von DortaRo reagieren zu können.
	/// </summary>
	public class DortaRo
	{
		/// <summary>
		/// Wird bei bestimmen Ansichtsmodifikationen ausgelöst.
		/// </summary>
		public delegate void OnEditNcElements(DortaRoEventArgs args);		

		/// <summary>
		/// Guards Initialize so the context-menu handler is subscribed only once per process.
		/// Without it, every menu would show each custom item once per subscription.
		/// </summary>
		static bool isInitialized = false;

		
		static BaseObjectCollList hideElementList = new BaseObjectCollList();
		/// <summary>
		/// Die Liste der versteckten Elemente.
		/// </summary>
		public static BaseObjectCollList HideElementList { get { return hideElementList; } set { hideElementList = value; } }

		static BaseObjectCollList selectedElementList = new BaseObjectCollList();

		
		/// <summary>
		/// Registriert die Kontextmenü-Erweiterung dieser Bibliothek.
		/// </summary>
		public static void Initialize()
		{
			// Set before subscribing, so repeated calls from ResourceHelper return early and add
			// no second handler.
			if (isInitialized) return;
			isInitialized = true;
			
			Document.CompleteContextMenu += new CompleteContextMenuEventHandler(CompleteContextMenu);
		}

		static Document activeDocument = null;
		static void CompleteContextMenu(object sender, CompleteContextMenuEventArgs e)
		{
			// The view cube menu gets no items, and both element lists keep their contents from
			// the last normal menu.
			if ( e.Type == CompleteContextMenuEventArgs.ContextMenuType.ViewCubeContextMenu )
				return;

			// The selection is copied when the menu opens. The click handlers act on this
			// snapshot, not on whatever is selected when the item is clicked.
			selectedElementList.Clear();
			// Kept for the click handlers, which get no document of their own.
			activeDocument = sender as Document;

			if (activeDocument.SelectedObjects.Count > 0)
			{
				// einige Elemente ausgewählt => zeige Menuepunkte zum Ausblenden
				foreach (BaseObject bo in  activeDocument.SelectedObjects)
					selectedElementList.Add(bo);

				e.CustomTaskList.Add(new CustomTask(ResourceHelper.GetString("strMnuHideElements"),
					new EventHandler(MnuHideElementsClick), Shortcut.None));

				e.CustomTaskList.Add(new CustomTask(ResourceHelper.GetString("strMnuShowOnlySelectedElements"),
					new EventHandler(MnuShowOnlySelectedElementsClick), Shortcut.None));
			}
			else
			{ 
				// nichts ausgewählt => zeige Menuepunkt zum Einblenden aller versteckten Elemente
				hideElementList.Clear();
				// Rebuilt only when nothing is selected. "Show all" is offered only if the active
				// foil has at least one hidden NcElement, so with zero hidden elements the menu
				// stays unchanged.
				foreach( BaseObject bo in ((BGroup)Brivelin.CyCore.Application.ActiveFoil).BaseObjectList )
				{
					NcElement e2 = bo as NcElement;
					if (e2 != null)
					{
						if (e2.IsHide)
							hideElementList.Add(bo);
					}
				}

				if (hideElementList.Count > 0)
				{				
					e.CustomTaskList.Add(new CustomTask(ResourceHelper.GetString("strMnuShowAllElements"),
						new EventHandler(MnushowAllElementsClick), Shortcut.None));
				}
			}
		}

		private static void MnuHideElementsClick(object sender, System.EventArgs e)
		{
			// b records whether this call switched the selection and snap view managers off. They
			// are re-enabled in finally only in that case, even if an element update throws.
			bool b = activeDocument.DisableAllViewMans(ViewManEnableToggleFlags.Selection | ViewManEnableToggleFlags.Snap);
			try
			{
				activeDocument.SelectObjects(null, true);

				foreach (BaseObject bo in selectedElementList)
				{
					bo.IsSelected = false;

					NcElement e2 = bo as NcElement;
					if( e2!=null )
					{
						e2.IsHide = true;

						// Removed, rebuilt and reinserted so the views pick up the geometry for
						// the new hide state. Reinsertion has to follow the rebuild.
						activeDocument.ViewManRemove(e2, true);
						e2.ConstructSolidGeometry();
						activeDocument.ViewManInsert(e2, true);
					}
				}
			}
			finally
			{
				if (b)
					activeDocument.EnableAllViewMans(true);
			}
		}

		private static void MnushowAllElementsClick(object sender, System.EventArgs e)
		{
			bool b = activeDocument.DisableAllViewMans(ViewManEnableToggleFlags.Selection | ViewManEnableToggleFlags.Snap);
			try
			{
				foreach (BaseObject bo in hideElementList)
				{
					bo.IsSelected = false;

					NcElement e2 = bo as NcElement;
					if (e2 != null)
					{
						e2.IsHide = false;

						activeDocument.ViewManRemove(e2, true);
						e2.ConstructSolidGeometry();
						activeDocument.ViewManInsert(e2, true);
					}
				}
			}
			finally
			{
				if (b)
					activeDocument.EnableAllViewMans(true);
			}
		}

		private static void MnuShowOnlySelectedElementsClick(object sender, System.EventArgs e)
		{
			bool b = activeDocument.DisableAllViewMans(ViewManEnableToggleFlags.Selection | ViewManEnableToggleFlags.Snap);
			try
			{
				activeDocument.SelectObjects(null, true);

				foreach (BaseObject bo in ((BGroup)Brivelin.CyCore.Application.ActiveFoil).BaseObjectList)
				{
					NcElement e2 = bo as NcElement;
					if (e2 != null)
					{
						// Every NcElement on the active foil is set, not only the selected ones.
						// Selected elements become visible even if they were hidden before, and
						// all others are hidden.
						e2.IsHide = !selectedElementList.Contains(bo);
						
						activeDocument.ViewManRemove(e2, true);
						e2.ConstructSolidGeometry();
						activeDocument.ViewManInsert(e2, true);
					}
				}
			}
			finally
			{
				if (b)
					activeDocument.EnableAllViewMans(true);
			}
		}

		// eine Hilfsmethode
		internal static void FireEvent(DortaRoEventArgs args)
		{
			// With no subscriber the event is skipped rather than invoked on null.
			if (onEditNcElements != null)
				onEditNcElements(args);
		}

		#region Befehls-Events

		/// <summary>
		/// Wird aufgerufen wenn Elemente skaliert werden (insb. Last Step)
		/// </summary>
		public static event OnEditNcElements onEditNcElements = null;
		#endregion

	}

	/// <summary>
	/// Eine relativ Einfache Helper-Class um auf Ressourcen zuzugreifen.
	/// </summary>
	public sealed class ResourceHelper
	{

		private static ResourceManager resMan;

		static ResourceHelper()
		{
			// Any first use of ResourceHelper also registers the context-menu extension.
			DortaRo.Initialize();
			 resMan = new ResourceManager("DortaRo.Resources.Strings", typeof(ResourceHelper).Assembly);
		}

		/// <summary>
		/// Lädt ein bitmap
		/// </summary>
		/// <param name="name">Der name (relativ zum Res Namespace).</param>
		/// <returns>Das Bitmap</returns>
		public static Bitmap LoadBitmap(string name) 
		{
			DortaRo.Initialize();
			// The name is resolved relative to the namespace of DortaRo. For example "icon.bmp"
			// is looked up as the manifest resource "DortaRo.Res.icon.bmp".
			return new Bitmap(typeof(DortaRo), "Res." + name);
		}


		/// <summary>
		/// Lädt ein bitmap in einer gewissen maßeinheit
		/// </summary>
		/// <param name="name">Der name (relativ zum Res Namespace).</param>
		/// <param name="size">Die gewünschte Größe.</param>
		/// <returns>Das Bitmap</returns>
		public static Bitmap LoadBitmap(string name, int size)
		{
			DortaRo.Initialize();
			// The loaded image is scaled to a size x size square. For example, size 16 gives a
			// 16x16 bitmap whatever the source aspect.
			using (Bitmap source = new Bitmap(typeof(DortaRo), "Res." + name))
			{
				return new Bitmap(source, size, size);
			}
		}
		
		/// <summary>
		/// Lädt ein bitmap in einer gewissen maßeinheit
		/// </summary>
		/// <param name="name">Der name (relativ zum Res Namespace).</param>
		/// <param name="x">Die x Größe.</param>
		/// <param name="y">Die Y-Größe.</param>
		/// <returns>Das Bitmap</returns>
		public static Bitmap LoadBitmap(string name, int x, int y)
		{
			DortaRo.Initialize();
			using (Bitmap source = new Bitmap(typeof(DortaRo), "Res." + name))
			{
				return new Bitmap(source, x, y);
			}
		}
		
		/// <summary>
		/// Liefert einen Text  in gewünschter Sprache lokalisiert.
		/// </summary>
		/// <param name="name">Der Name des Ressourceneintrags.</param>
		/// <returns>Der Text in der gewünschten Landessprache.</returns>
		public static string GetString(string name)
		{
			try
			{
				DortaRo.Initialize();
				// A key that is missing returns null here, not the key. Only an exception, such as
				// a missing resource set, falls back to the name itself.
				return resMan.GetString(name);
			}
			catch
			{
				return name;
			}
		}

	}
}
