/*
 * Supplies a default task's menu text and its (sender, EventArgs) handler.
 */
using System;

namespace Brivelin.CyCore
{
   public interface IDefaultTaskCustomizer
   {
      void OnDefaultTask(object sender, EventArgs e);
      string DefaultTaskMenuEntryText { get; }
   }
}
