/*
 * Groups boundary elements into one Legend_PsiRoomData per room number and returns those entries
 * sorted by ascending room number. Each entry keeps its room number and its own list of the
 * boundaries that belong to it. Any failure while grouping or sorting is logged, and an empty list
 * is returned instead.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using System;

namespace Brivelin.PlugIns.PsiTherm.Views.Drawing.Legend
{
    class Legend_PsiRoomData
    {
        /// <summary>
        /// In der Regel Raumbelegung mit einem "Psi"-Wert der angegeben wurde
        /// Falls der Wert aber explizite Null ist zählt dieser nicht.
        /// </summary>
        private Poly2 polyKontur = new Poly2();

        /// <summary>
        /// Raumnummer => -1 Schwarzer Hintergrundkasten
        /// </summary>
        private int roomIdx = -1;

        /// <summary>
        /// Das Einbauelement, welche im Raum in der Darstellung eingesetzt werden sollen.
        /// </summary>
        private BaseObjectCollList tempElementCollAtRoomsList = new BaseObjectCollList();

        /// <summary>
        /// Liste zum sortieren nach Raumnummern
        /// </summary>
        private BaseList<int> tempRoomIDX = new BaseList<int>();

        public Legend_PsiRoomData()
        {
        }

        /// <summary>
        /// Creates an entry for room ri with an empty outline and an empty element list.
        /// </summary>
        public Legend_PsiRoomData(int ri)
        {
            roomIdx = ri;
        }

        public Poly2 PolyKontur { get => polyKontur; set => polyKontur = value; }

        public int RoomIdx { get => roomIdx; set => roomIdx = value; }

        public BaseObjectCollList TempElementCollAtRoomsList { get => tempElementCollAtRoomsList; set => tempElementCollAtRoomsList = value; }

        public BaseList<int> TempRoomIDX { get => tempRoomIDX; set => tempRoomIDX = value; }

        /// <summary>
        /// sortiert - nach Raumummern aufsteigend wie in Matrix
        /// </summary>
        public static BaseList<Legend_PsiRoomData> Get_Room_Ordered(BaseObjectCollList tempElListData)
        {
            // If any item in the input is not a BoundaryElement, the cast in the loop throws, and
            // the catch returns an empty list.
            try
            {
                BaseList<Legend_PsiRoomData> roomList = new BaseList<Legend_PsiRoomData>();
                // The loop walks a new list built from the input rather than the caller's list.
                BaseObjectCollList copyTempElListData = new BaseObjectCollList(tempElListData);
                BaseObjectCollList boundList = new BaseObjectCollList();

                //Verteile auf Räume
                foreach (BoundaryElement bound in copyTempElListData)
                {
                    // Room numbers below 1, such as 0 or -1, get no room entry.
                    if (bound.BoundProps.RoomNumber < 1)
                    {
                        boundList.Add(bound);
                        continue;
                    }

                    // Finds an existing entry by a linear scan, so each room number yields at most
                    // one entry.
                    Legend_PsiRoomData roomF = null;
                    foreach (Legend_PsiRoomData room in roomList)
                    {
                        if (bound.BoundProps.RoomNumber == room.RoomIdx)
                        {
                            roomF = room;
                            break;
                        }
                    }

                    // The first boundary seen for a room number creates that room's entry, so
                    // entries start in the order rooms first appear.
                    if (roomF == null)
                    {
                        roomF = new Legend_PsiRoomData(bound.BoundProps.RoomNumber);
                        roomList.Add(roomF);
                    }

                    var index = roomF.tempElementCollAtRoomsList.Add(bound);
                    var index2 = boundList.Add(bound);
                }

                //sortiert nach Raumnummern aufsteigend wie in Matrix
                int count = roomList.Count;
                // Shell sort with gaps count/2, count/4, …, 1. For example, rooms 4,2,3,1 give
                // count 4: gap 2 gives 3,1,4,2, then gap 1 gives 1,2,3,4.
                for (int gap = count / 2; gap > 0; gap /= 2)
                {
                    for (int i = gap; i < count; i++)
                    {
                        // Moves an entry back in steps of gap while the entry before it has a
                        // larger room number.
                        for (int j = i - gap; j >= 0 && roomList[j].RoomIdx > roomList[j + gap].RoomIdx; j -= gap)
                        {
                            int pos = j + gap;
                            Legend_PsiRoomData swap = roomList[j];
                            roomList[j] = roomList[pos];
                            roomList[pos] = swap;
                        }
                    }
                }

                return roomList;
            }
            catch (Exception ea)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(null, ea.StackTrace, LoggingType.Error);
                return new BaseList<Legend_PsiRoomData>();
            }
        }
    }
}
