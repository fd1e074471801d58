/*
 * Implementers add their custom tasks to the given CustomTaskList and return a bool.
 */
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{
   public interface ICustomTaskProvider
   {
      bool AddCustomTasks( CustomTaskList customTasks );
   }
}
