// stand-in: the opening elements' strings (task names, messages, item description format) (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class AECStrings
    {
        public const string CY_BASEOBJECT_CUSTOMTASKNULL = "CY_BASEOBJECT_CUSTOMTASKNULL";
        public const string CY_GENERALERROR_SHOULDNEVERHAPPEN = "CY_GENERALERROR_SHOULDNEVERHAPPEN";
        public const string CY_DOOR_CUSTOMTASK_NAME_CHANGEHINGE = "CY_DOOR_CUSTOMTASK_NAME_CHANGEHINGE";
        public const string CY_EXCEPTIONNOTACTIVATE_OPENING = "CY_EXCEPTIONNOTACTIVATE_OPENING";
        public const string CY_EXCEPTIONNOTACTIVATE_OPENINGELEMENT = "CY_EXCEPTIONNOTACTIVATE_OPENINGELEMENT";
        public const string CY_EXCEPTIONNOTGENERATE_OPENING = "CY_EXCEPTIONNOTGENERATE_OPENING";
        public const string CY_EXCEPTIONNOTGENERATE_OPENINGELEMENT = "CY_EXCEPTIONNOTGENERATE_OPENINGELEMENT";
        public const string CY_OPENINGS_ITEMDESCRIPTION_FORMAT = "CY_OPENINGS_ITEMDESCRIPTION_FORMAT";
        public const string CY_OPENING_CUSTOMTASK_NAME_INVERTNORMAL = "CY_OPENING_CUSTOMTASK_NAME_INVERTNORMAL";
    }
}
