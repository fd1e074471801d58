using DraraLio.Fem2DHeat.Plot;

namespace DraraLio.Isoterms {
  /// <summary>
  /// A pending pair of contour points for the isotherm queue.
  /// </summary>
  class QueueItem {
    /// <summary>Точка, с которой неизвестно, имеются ли  смежные с ней по дуге или линии</summary>
    public HeatNode n1;

    ///<summary>текущая точка</summary>
    public HeatNode n2;

    /// <summary>Конструктор</summary>
    /// <param name="n1">Первая точка</param>
    /// <param name="n2">Вторая точка</param>
    public QueueItem(HeatNode n1, HeatNode n2) {
      this.n1 = n1; this.n2 = n2;
    }

  }
}
