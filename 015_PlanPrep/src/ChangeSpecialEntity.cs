/*
 * Applies one ACI colour and one layer to entity types whose colour is held in more than the
 * entity colour: table cell content, block attributes, dimension and leader parts, and multileader
 * parts. Each branch returns, so only the first matching type is changed, and any other entity is
 * left untouched.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
	public class ChangeSpecialEntity
	{
		public static void Change(Entity ent, int colorIndex, Transaction tr, string layerName)
		{
			Autodesk.AutoCAD.Colors.Color color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, (short)colorIndex);
			if (ent is Table tableEnt)
			{
				tableEnt.Cells.ContentColor = color;
				tableEnt.ColorIndex = colorIndex;
				tableEnt.Layer = layerName;
				return;
			}
			if (ent is BlockReference bkRenf)
			{
				// Only the attribute references are changed here; the caller sets the block
				// reference's own colour.
				foreach (ObjectId attId in bkRenf.AttributeCollection)
				{
					AttributeReference attrefTraget = tr.GetObject(attId, OpenMode.ForWrite) as AttributeReference;
					attrefTraget.ColorIndex = colorIndex;
					attrefTraget.Layer = layerName;
				}
				return;
			}
			if (ent is Dimension dimEnt1)
			{
				// The text, dimension line and extension line colours are all set, so none of them
				// keeps its own colour.
				dimEnt1.Dimclrt = color;
				dimEnt1.Dimclrd = color;
				dimEnt1.Dimclre = color;
				dimEnt1.Color = color;
				dimEnt1.ColorIndex = colorIndex;
				dimEnt1.Layer = layerName;
				return;
			}
			if (ent is Leader dimEnt2)
			{
				dimEnt2.Dimclrd = color;
				dimEnt2.Color = color;
				dimEnt2.Color = color;
				dimEnt2.Layer = layerName;
				return;
			}
			if (ent is MLeader mleaderEnt)
			{
				mleaderEnt.Color = color;
				mleaderEnt.LeaderLineColor = color;
				mleaderEnt.BlockColor = color;
				mleaderEnt.TextColor = color;
				mleaderEnt.Color = color;
				mleaderEnt.Layer = layerName;
				return;
			}
		}
	}
}
