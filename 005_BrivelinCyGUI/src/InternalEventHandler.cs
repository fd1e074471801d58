/*
 * Internal delegate taking a sender and an A.RQ argument.
 */
namespace Brivelin.CyGUI
{
    internal delegate void InternalEventHandler(object sender, A.RQ e);
}
