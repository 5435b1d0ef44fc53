/*
 * Recolours and relayers every block reference in the current space whose true name is in the
 * form's list, including matches nested inside other blocks' definitions, and then recolours the
 * entities inside each matched block's definition. ChangeBlk walks the current space and either
 * changes a reference or hands it to FindBlockInNest, which recurses through definitions. Matches
 * go to ChangeBlockDefProperties, and ChangeSpecialEntity updates attributes, tables, dimensions
 * and leaders. When the form's xdata flags are set, the colour and layer come from values stored
 * on each entity, read by PrevColor and PrevLayer. All later transactions are nested inside the
 * one ChangeBlk opens.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;

namespace PlanPrep
{
	public class ChangeBlkProperties
	{
		public ChangeBlkProperties(Autodesk.AutoCAD.ApplicationServices.Document doc, RetrieveColorLayerForm form)
		{
			ChangeBlk(doc, form);
			// Regenerates after the transaction has committed, so the new colours and layers are
			// drawn.
			doc.Editor.Regen();
		}

		void ChangeBlk(Autodesk.AutoCAD.ApplicationServices.Document doc, RetrieveColorLayerForm form)
		{
			try
			{
				string layer = form.EntityLayer;
				int colorIndex = form.EntityColorIndex;

				using (Transaction transaction = doc.Database.TransactionManager.StartTransaction())
				{
					// Only the current space is walked; every entity in it is opened for write,
					// but only block references are changed.
					BlockTableRecord btr = transaction.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead) as BlockTableRecord;
					foreach (ObjectId objId in btr)
					{
						BlockReference blkReference = transaction.GetObject(objId, OpenMode.ForWrite) as BlockReference;
						if (blkReference != null)
						{
							if (form.BlockNames.Contains(blkReference.TrueName()))
							{
								// Both branches change the reference and its attributes; they
								// differ only in whether the colour index comes from the block's
								// stored value or from the form.
								if (form.UseXdataColor)
								{
									// A block without stored values keeps its own colour and layer.
									colorIndex = PrevColor(transaction, blkReference);
									if (form.UseXdataLayer) layer = PrevLayer(transaction, blkReference);
									blkReference.ColorIndex = colorIndex;
									blkReference.Layer = layer;
									ChangeSpecialEntity.Change(blkReference, colorIndex, transaction, layer);
								}
								else
								{
									if (form.UseXdataLayer) layer = PrevLayer(transaction, blkReference);
									blkReference.ColorIndex = colorIndex;
									blkReference.Layer = layer;
									// Its attributes follow, as a nested match's do.
									ChangeSpecialEntity.Change(blkReference, colorIndex, transaction, layer);
								}
								// Changing the definition's entities affects every reference to
								// that block, not just this one.
								ChangeBlockDefProperties(blkReference, layer, colorIndex, doc, form.UseXdataColor, form.UseXdataLayer);
							}
							else
							{
								// A non-matching block may still contain matching blocks, so its
								// definition is searched.
								FindBlockInNest(blkReference, doc, form.BlockNames, layer, colorIndex, form.UseXdataColor, form.UseXdataLayer);
							}
						}
					}

					transaction.Commit();
				}
			}
			catch (System.Exception)
			{
				// The transaction is disposed without Commit, so none of the changes are kept, and
				// the exception reaches the constructor's caller.
				throw;
			}
		}

		void FindBlockInNest(BlockReference blkReference, Autodesk.AutoCAD.ApplicationServices.Document doc, List<string> blkNames, string layerName, int colorIndex, bool useXdataColor, bool useXdataLayer)
		{
			using (Transaction transaction = doc.Database.TransactionManager.StartTransaction())
			{
				// The search runs once per reference, so a definition reached through two
				// references is searched twice.
				foreach (ObjectId obj in (BlockTableRecord)transaction.GetObject(blkReference.BlockTableRecord, OpenMode.ForWrite))
				{
					BlockReference bkr = transaction.GetObject(obj, OpenMode.ForWrite) as BlockReference;
					if (bkr != null)
					{
						if (blkNames.Contains(bkr.TrueName()))
						{
							if (useXdataColor)
							{
								// As at the top level, each block takes its own stored values.
								colorIndex = PrevColor(transaction, bkr);
								if (useXdataLayer) layerName = PrevLayer(transaction, bkr);
								bkr.ColorIndex = colorIndex;
								bkr.Layer = layerName;
								ChangeSpecialEntity.Change(bkr, colorIndex, transaction, layerName);
							}
							else
							{
								if (useXdataLayer) layerName = PrevLayer(transaction, bkr);
								bkr.ColorIndex = colorIndex;
								bkr.Layer = layerName;
							}
							ChangeBlockDefProperties(bkr, layerName, colorIndex, doc, useXdataColor, useXdataLayer);
							ChangeSpecialEntity.Change(bkr, colorIndex, transaction, layerName);
						}
						else
						{
							FindBlockInNest(bkr, doc, blkNames, layerName, colorIndex, useXdataColor, useXdataLayer);
						}
					}
				}
				// This commit hands the changes to the outer transaction; they are kept only when
				// ChangeBlk commits.
				transaction.Commit();
			}
		}

		void ChangeBlockDefProperties(BlockReference blockReference, string layerName, int colorIndex, Autodesk.AutoCAD.ApplicationServices.Document doc, bool useXdataColor, bool useXdataLayer)
		{
			using (Transaction transaction = doc.Database.TransactionManager.StartTransaction())
			{
				foreach (ObjectId obj in (BlockTableRecord)transaction.GetObject(blockReference.BlockTableRecord, OpenMode.ForWrite))
				{
					// Every entity in the definition is recoloured, including those set to follow
					// the block or layer colour.
					Entity ent = (Entity)transaction.GetObject(obj, OpenMode.ForWrite);
					if (ent != null)
					{
						if (ent is BlockReference nestedBlockReference)
						{
							// A nested reference gets its attributes changed and its definition
							// recursed into, but the reference itself keeps its colour and layer.
							ChangeSpecialEntity.Change(nestedBlockReference, colorIndex, transaction, layerName);
							ChangeBlockDefProperties(nestedBlockReference, layerName, colorIndex, doc, useXdataColor, useXdataLayer);
						}
						else
						{
							if (useXdataColor)
							{
								// With xdata enabled, each entity's own stored values are used.
								colorIndex = PrevColor(transaction, ent);
								if (useXdataLayer) layerName = PrevLayer(transaction, ent);
							}
							else if (useXdataLayer) layerName = PrevLayer(transaction, ent);

							if (ent != null)
							{
								ent.ColorIndex = colorIndex;
								ent.Layer = layerName;
								ChangeSpecialEntity.Change(ent, colorIndex, transaction, layerName);
							}
						}
					}
				}
				transaction.Commit();
			}
		}

		/// <summary>
		/// The colour index stored by NFBC, or the entity's own when it has none.
		/// </summary>
		static int PrevColor(Transaction transaction, Entity entity)
		{
			// A stored value of "5" yields 5; a value that does not parse as an integer falls back
			// to the entity's ColorIndex.
			return int.TryParse(NSVLibUtils.XDataUtil.ReadXData(transaction, entity.ObjectId, "BRAVOTRARetrieveEntity", "prevColor"), out int colorIndex) ? colorIndex : entity.ColorIndex;
		}

		/// <summary>
		/// The layer stored by NFBC, or the entity's own when it has none.
		/// </summary>
		static string PrevLayer(Transaction transaction, Entity entity)
		{
			string layer = NSVLibUtils.XDataUtil.ReadXData(transaction, entity.ObjectId, "BRAVOTRARetrieveEntity", "prevLayer");
			// The literal "Not Set" marks an absent layer; any other returned string is used as
			// the layer name.
			return layer == "Not Set" ? entity.Layer : layer;
		}
	}
}
