/*
 * Lists room names for seven numbered occupancy categories as static string lists. The class
 * itself is not static, but all of its members are, so creating an instance gives access to
 * nothing extra.
 */
using System.Collections.Generic;

namespace ExeLoader;

public class OccupancyCategoriesNFPA13D
{

    public static List<string> Category1 = new()
    {
        "Bedroom",
        "Corridor",
        "Dining Room",
        "Master Bedroom",
        "Closet",
        "Kitchen",
        "Laundry",
        "Living Room",
        "Lobby",
        "WC",
        "Stair",
        "Walk In Closet",
    };

    /// <summary>
    /// Category Two and Category Four each hold a single name, and both initializers end with a
    /// trailing comma, which C# allows.
    /// </summary>
    public static List<string> Category2 = new()
    {
        "Mechanical Closet",
    };

    public static List<string> Category3 = new()
    {
        "Clothes Closets",
        "Linen Clothes",
        "Pantries"
    };

    public static List<string> Category4 = new()
    {
        "Bathroom",

    };

    public static List<string> Category5 = new()
    {
        "Saunas",
        "Steam Room"
    };
    /// <summary>
    /// The lists are public, mutable and shared, so a change made through any caller is seen by all
    /// others.
    /// </summary>
    public static List<string> Category6 = new()
    {
        "Attics with Storage",
        "Attics without Storage",
        "Penthouse Equipment Rooms",
        "Elevator Machine Room",
        "Floor/Ceiling Spaces",
        "Elevator Shafts",
        "Crawl Spaces"
    };
    public static List<string> Category7 = new()
    {
        "Garages",
        "Open Attached Porchers",
        "Carports"
    };

}
