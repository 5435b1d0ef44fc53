/*
 * Groups room names into four numbered occupancy categories, held as public static string lists
 * that are built once when the class is first used and shared by every caller.
 */
using System.Collections.Generic;

namespace ExeLoader;

public static class OccupancyCategoriesNFPA13
{
    /// <summary>
    /// The fields are public and not readonly, so any code can add to, remove from or replace a
    /// list, and every other user sees the change.
    /// </summary>
    public static List<string> Category1 = new()
    {
        "Bedroom",
        "Living Room",
        "Master Bedroom",
        "Corridor",
        "Closet",
        "Entry",
        "W.I.C (Walk In Closet)",
        "Bath",
        "WC (Bath)",
        "W/D (Washer & Dryer)",
        "Lobby (In Residential Areas)",
        "Laundry (Inside dwelling units)",
        "WC (Inside dwelling units with shower)",
        "Elev.Lobby (In residential areas)"
    };

    public static List<string> Category2 = new()
    {
        "Laundry (Outside dwelling units)",
        "Amenity Room",
        "Elev.Lobby (In non-residetial areas)",
        "Fitness Room",
        "Meeting Room",
        "Stair",
        "Vestibule",
        "Lobby (In non-residential areas)",
        "WC (Outside dwelling units with shower)",
        "Work Room",
        "Yoga",
        "Office",
        "WC (Outside dwelling units)"
    };

    /// <summary>
    /// Names are stored verbatim with their punctuation, so near variants such as "Garbage Chute"
    /// and "Garbage Chute Room", or "C.A.C.F (Central Alarm and Control Facility)" and "CACF Room",
    /// are separate entries.
    /// </summary>
    public static List<string> Category3 = new()
    {
        "Bike Room",
        "Bike Parking",
        "Bicycle Storage",
        "Mechanical Room",
        "Electrical Room",
        "Garbage Chute Room",
        "Mech./Elec.Room",
        "Mechanical Penthouse",
        "Janitor Room",
        "Parking Space",
        "Drive Way",
        "Garbage Chute",
        "Garbage Container",
        "Work Shop",
        "C.A.C.F (Central Alarm and Control Facility)",
        "CACF Room",
        "Control Room",
        "Elevator Control Room",
        "IT Room"
    };

    public static List<string> Category4 = new()
    {
        "Storage Rooms",
        "General Storage",
        "Storage Lockers",
        "Office Storage"
    };

}
