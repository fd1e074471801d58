/*
 * Orders BaseObject instances by DrawingPriority, lowest first, for sorts that take the
 * non-generic IComparer.
 */
namespace Brivelin.CyCore
{
    using System.Collections;

    public class BaseObjectDrawingPriorityComparer : IComparer
    {
        public BaseObjectDrawingPriorityComparer()
        {
        }

        public int Compare(object obj1, object obj2)
        {
            // Anything that is not a BaseObject, null included, is logged and then rejected with
            // an exception, so a mixed list cannot be sorted with this comparer.
            if (!(obj1 is BaseObject))
            {
                Brivelin.PrilaZo.Logging.Log(this, A.UA.L(4849), A.UA.L(4864), Brivelin.PrilaZo.LoggingType.Error);
                throw new Brivelin.PrilaZo.BaseArgumentException(A.UA.L(4864));
            }
            if (!(obj2 is BaseObject))
            {
                Brivelin.PrilaZo.Logging.Log(this, A.UA.L(4849), A.UA.L(4864), Brivelin.PrilaZo.LoggingType.Error);
                throw new Brivelin.PrilaZo.BaseArgumentException(A.UA.L(4864));
            }
            BaseObject first = obj1 as BaseObject;
            BaseObject second = obj2 as BaseObject;
            if (first.DrawingPriority < second.DrawingPriority)
            {
                return -1;
            }
            if (first.DrawingPriority > second.DrawingPriority)
            {
                return 1;
            }
            // Only equal priorities reach this line, and they fall back to Comparer.Default. For
            // example, priorities 2 and 2 end up here, while 1 against 3 returns -1.
            return Comparer.Default.Compare(obj1, obj2);
        }
    }
}
