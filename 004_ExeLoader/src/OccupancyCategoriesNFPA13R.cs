/*
 * Lists room names for five numbered occupancy categories as mutable public static string lists,
 * built once before the class is first used and shared across the program.
 */
using System.Collections.Generic;

namespace ExeLoader;

public class OccupancyCategoriesNFPA13R
{
    /// <summary>
    /// Category One mixes long names with short forms such as "WC", "WIC" and "Bath", several of
    /// them packed onto one line. Each is a distinct string, so "WIC" and "W.I.C (Walk In Closet)"
    /// are listed separately.
    /// </summary>
    public static List<string> Category1 = new()
    {
        "Bedroom",
        "Corridor",
        "Dining Room",
        "Master Bedroom",
        "Closet",
        "Ensuite",
        "Entry",
        "Foyer",
        "Great Room",
        "Hall Way",
        "Kitchen",
        "Laundry",
        "Living Room",
        "Lobby",
        "Study Room",
        "W.I.C (Walk In Closet)",
        "WC (With shower)",
        "WC","WIC","Bath","W/D (Washer & Dryer)","Laundry (Inside dwelling units)","WC (Inside dwelling units with shower)","Elev. Lobby (In residential areas)","Lobies (Not in hotels and motels)","Halls","Lounges",
        "Elev.Loby (In non-residential areas)"
    };
    public static List<string> Category2 = new()
    {
        "Yoga Room",
        "Vestibule",
        "Office",
        "Indoor Amenity Room",
        "Bld.Mgt.Office",
        "Laundry (Outside dwelling units)",
        "Fitness Room",
        "Meeting Room",
        "Stair",
        "WC (Outside dwelling units with shower)",
        "Work Room",
        "WC (Outside dwelling units)"

    };
    /// <summary>
    /// Category Three likewise keeps "Electrical" and "Electrical Room", and "Garbage" and "Garbage
    /// Room", as separate entries.
    /// </summary>
    public static List<string> Category3 = new()
    {
        "Water Meter Room",
        "Sprinkler Room",
        "Service Room",
        "Meter Room",
        "Mechanical Room",
        "Machine Room",
        "M&E(Mechanical & Electrical)",
        "Janitor Room",
        "Gas Meter Room",
        "Garbage",
        "Garbage Room",
        "Electrical",
        "Electrical Room",
        "CACF Room",
        "Bike Room"
    };
    public static List<string> Category4 = new()
    {
        "Garage",
        "Parking"
    };
    /// <summary>
    /// The last list also ends with a trailing comma, which C# allows in a collection initializer.
    /// </summary>
    public static List<string> Category5 = new()
    {
        "Storage Rooms",
        "Storage",
        "Locker Room",
    };
}
