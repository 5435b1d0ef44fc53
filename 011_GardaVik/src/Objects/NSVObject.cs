/*
 * Immutable record of one obstacle: its position, Zone, type and the message shown for it, taken
 * from the standard unless supplied.
 */
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using StandardUtils.NSVObjects;

namespace GardaVik.Objects
{
    public class NSVObject : INSVObject
    {
        public Zone Zone { get; }
        public Point3d Position { get; }
        public ObjectType ObjectType { get; }
        public ObjectMessage Message { get; }

        public NSVObject(Point3d position, Zone zone, ObjectType objectType, StandardEdition standardEdition, StandardName standardName, string message = null, string title = null)
        {
            ObjectType = objectType;
            Position = position;
            Zone = zone;
            // Both message and title are needed to override; if either is null, the standard's
            // message for the object type is used.
            if (message == null || title == null)
            {
                var msg = new NSVObjectMessage(InputData.Unit, standardEdition, standardName, objectType);
                Message = msg.Message;
            }
            else
            {
                Message = new ObjectMessage(title, message);
            }
        }
    }
}
