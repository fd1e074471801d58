/*
 * Reports whether an object was pre-initialized and the size and text it had then; PostInitialize
 * completes the setup afterwards.
 */
using System.Drawing;

namespace Brivelin.CyGUI.Base
{
    public interface ISupportPreInitialize
    {
        bool PreInitialized { get; }

        Size PreInitSize { get; }

        string PreInitText { get; }

        void PostInitialize();
    }
}
