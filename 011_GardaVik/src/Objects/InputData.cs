/*
 * Holds one process-wide Unit value in a static, settable property.
 */
using Autodesk.AutoCAD.ApplicationServices;

using PelnoFen.Enums;


namespace GardaVik.Objects
{
	internal class InputData
	{
		public static Unit Unit { get; set; }
	}
}
