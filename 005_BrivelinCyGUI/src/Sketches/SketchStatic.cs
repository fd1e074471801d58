using System.Windows.Forms;
using System.Drawing;

using Brivelin.CyMath;

namespace Brivelin.CyGUI.Sketches
{	
	/// <summary>
	/// Klasa statycznego sketcha - rysunku obslugujacego kontrolki
	/// </summary>
	public class SketchStatic:PictureBox, ISketchStatic, ISketch
	{
		private System.ComponentModel.Container components = null;
		private SketchItemList items = new SketchItemList();
		private Control lastControl;

		/// <summary>
		/// Utworz nowa statyczna sketcha
		/// </summary>
		public SketchStatic()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Zwalnia wszystkie używane zasoby.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Znajdz element w sketchu o zadanych wspolrzednych
		/// </summary>
		/// <param name="X">wspolrzedna ekranowa X</param>
		/// <param name="Y">wspolrzedna ekranowa Y</param>
		/// <returns>Element sketcha lub null jesli nie ma tam nic</returns>
		private SketchItem FindItem(int X, int Y)
		{
			double x = (double)X;
			double y = (double)Y;

            // Items are tested in list order and the first whose box holds the point wins, so
            // earlier items lie on top for clicks.
            ISketchItemEnumerator e = items.GetEnumerator();
            try
            {
		        while(e.MoveNext()) 
		        {
					SketchItem it = e.Current;
                
					// Item size for text items is only set when painted, so hit testing uses the
					// size from the last paint.
					double left = it.Position.x;
					double top = it.Position.y;
					if(it.Text.IndexOf(Resx.GetMessage("#stx7352")) >= 0)
					{
						left -= it.Size.x/2;
						top -= it.Size.y/2;
					}
					if(x >= left && x <= left + it.Size.x && y >= top && y <= top + it.Size.y)
						return it;
				}
            }
            finally
            {
                if (e is System.IDisposable)
                    (e as System.IDisposable).Dispose();
            }
                
			return null;
		}

		#region public

		/// <summary>
		/// Get item count
		/// </summary>
		public int ItemCount
		{
			get { return this.items.Count; }
		}

		/// <summary>
		/// Dodaj kontrolke do ekranu
		/// </summary>
		/// <param name="control">Kontrolka jako przycisk, pole tekstowe itd.</param>
		/// <param name="position">Jej wspolrzedne</param>
		/// <param name="text">Etykieta do wyswietlenia</param>
		public void AddControl(Control control, Vector2 position, string text)
		{
			// Focus events are hooked so the label of the active control can be shown in red.
			control.Enter += new System.EventHandler(this.Control_Enter);
			control.Leave += new System.EventHandler(this.Control_Leave);

			int item = this.items.Add(new SketchItem(control, position, text));
			this.Invalidate();
		}

		/// <summary>
		/// Dodaj kontrolke do ekranu
		/// </summary>
		/// <param name="control">Kontrolka jako przycisk, pole tekstowe itd.</param>
		/// <param name="position">Jej wspolrzedne</param>
		/// <param name="text">Etykieta do wyswietlenia</param>
		/// <param name="fnt">Czcionka etykiety</param>
		public void AddControl(Control control, Vector2 position, string text, Font fnt)
		{
			control.Enter += new System.EventHandler(this.Control_Enter);
			control.Leave += new System.EventHandler(this.Control_Leave);

			int item = this.items.Add(new SketchItem(control, position, text, fnt));
			this.Invalidate();
		}

		/// <summary>
		/// Dodaj kontrolke do ekranu
		/// </summary>
		/// <param name="control">Kontrolka jako przycisk, pole tekstowe itd.</param>
		/// <param name="position">Jej wspolrzedne</param>
		/// <param name="text">Etykieta do wyswietlenia</param>
		/// <param name="fnt">Czcionka etykiety</param>
		/// <param name="clr">Kolor etykiety</param>
		public void AddControl(Control control, Vector2 position, string text, Font fnt, Color clr)
		{
			control.Enter += new System.EventHandler(this.Control_Enter);
			control.Leave += new System.EventHandler(this.Control_Leave);

			int item = this.items.Add(new SketchItem(control, position, text, fnt, clr));
			this.Invalidate();
		}

		/// <summary>
		/// Dodaj przezroczysty pusty obszar do ekranu wyswietlajacy wypelniony kolor o zadanym rozmiarze
		/// </summary>
		/// <param name="control">Kontrolka jako przycisk, pole tekstowe itd.</param>
		/// <param name="position">Wspolrzedne</param>
		/// <param name="size">Rozmiar</param>
		/// <param name="text">Etykieta do wyswietlenia</param>
		/// <param name="clr">Kolor</param>
		public void AddControl(Control control, Vector2 position, Vector2 size, string text, Color clr)
		{
			control.Enter += new System.EventHandler(this.Control_Enter);
			control.Leave += new System.EventHandler(this.Control_Leave);

			int item = this.items.Add(new SketchItem(control, position, text, size, clr));		
			this.Invalidate();
		}

		/// <summary>
		/// Usun wszystkie kontrolki z ekranu
		/// </summary>
		public void Clear()
		{
			items.Clear();
			this.Refresh();
		}

		/// <summary>
		/// Pozyskaj element w podanym indexie
		/// </summary>
		/// <param name="index">Index</param>
		/// <returns>Element sketcha</returns>
		public SketchItem GetItem(int index)
		{
			int last = items.Count-1;
			// Any index past the end returns the first item; an empty list still fails, as does a
			// negative index.
			if(index > last)
				return items[0];
			else
				return items[index];
		}
		#endregion

		#region events

		/// <summary>
		/// Osblugz zdarzenie aktywacji kontrolki na ekranie. 
		/// </summary>
		/// <param name="sender">Kontrolka</param>
		/// <param name="e">Dane</param>
		private void Control_Enter(object sender, System.EventArgs e)
		{
			// The entered control is stored and the area is repainted to show its label red; Leave
			// clears it and repaints as well.
			this.lastControl = (Control)sender;
			this.Invalidate();
		}

		/// <summary>
		/// Osblugz zdarzenie dezaktywacji kontrolki na ekranie. 
		/// </summary>
		/// <param name="sender">Kontrolka</param>
		/// <param name="e">Dane</param>
		private void Control_Leave(object sender, System.EventArgs e)
		{
			this.lastControl = null;
			this.Invalidate();
		}
		
		/// <summary>
		/// Rysuj elementy sketcha
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void Sketch_Paint(object sender, PaintEventArgs e)
		{
			e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

            ISketchItemEnumerator enumerator = items.GetEnumerator();
            try
            {
				while(enumerator.MoveNext()) 
				{
					SketchItem it = enumerator.Current;
					string t = it.Text;

                    // Rysuj okrąg
                    if (t.IndexOf(Resx.GetMessage("#stx7352")) >= 0)
                    {
	                    Rectangle rect = new Rectangle();
	                    // For circles the position is the centre, and the stored size is the
	                    // diameter along each axis.
	                    rect.X = (int)it.Position.x - (int)it.Size.x/2;
	                    rect.Y = (int)it.Position.y - (int)it.Size.y/2;
	                    rect.Width = (int)it.Size.x;
	                    rect.Height = (int)it.Size.y;

	                    using (Pen pen = new Pen(it.Color))
	                    {
                        e.Graphics.FillEllipse(Brushes.White, rect);
                        e.Graphics.DrawEllipse(pen, rect);
	                    }
                    }
                    else
                    {
                        SizeF size = e.Graphics.MeasureString(it.Text, it.Font);
                        // The measured text size is stored on the item so FindItem can hit-test
                        // the label.
                        it.Size = new Vector2(size.Width, size.Height);

                        float x = (float)it.Position.x;
                        float y = (float)it.Position.y;

                        // A label with its own colour is always drawn in it; Transparent means the
                        // colour follows the control state.
                        if (it.Color != Color.Transparent)
                        {
                            using (SolidBrush sb = new SolidBrush(it.Color))
                                e.Graphics.DrawString(it.Text, it.Font, sb, x, y);
                        }
                        else if (it.Control.Enabled)
                        {
                            if (it.Control == this.lastControl)
                                e.Graphics.DrawString(it.Text, it.Font, Brushes.Red, x, y);
                            else
                                e.Graphics.DrawString(it.Text, it.Font, Brushes.Blue, x, y);
                        }
                        else
                            e.Graphics.DrawString(it.Text, it.Font, Brushes.Gray, x, y);
                    }
				}
            }
            finally
            {
                if (enumerator is System.IDisposable)
                    (enumerator as System.IDisposable).Dispose();
            }
		}

        #region Mouse Events

		/// <summary>
		/// Zdarzenie klikniecia myszki
		/// </summary>
		/// <param name="sender">Obiekt</param>
		/// <param name="e">Dane zdarzenia</param>
		private void OnMouseDown(object sender, MouseEventArgs e)
		{
			SketchItem item = FindItem(e.X, e.Y);
			if(item != null)
			{
				// A click on a label or circle moves focus to its control, which through Enter
				// marks it as the active one.
				bool isFocused = item.Control.Focus();
				this.Invalidate();
			}
		}
		
		/// <summary>
		/// Zdarzenie ruchu myszki
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnMouseMove(object sender, MouseEventArgs e)
		{
			SketchItem item = FindItem(e.X, e.Y);
			if(item != null)
			{
				this.Cursor = Cursors.Hand;
				return;
			}
			this.Cursor = Cursors.Default;
		}
        #endregion


        #endregion

		#region initialize

		/// <summary>
		/// Zainicjuj komponenty okna
		/// </summary>
		private void InitializeComponent()
		{	
			this.BackColor = Color.White;

			this.Paint += new System.Windows.Forms.PaintEventHandler(this.Sketch_Paint);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.OnMouseMove);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnMouseDown);
        }
        #endregion
	}
}
