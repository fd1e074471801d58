// stand-in: the stair math's log messages (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class Messages
    {
        public const string nStairReplacemendCalc = "nStairReplacemendCalc";
    }
}
