using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils;

/// <summary>Attribute values of block references, by tag (tags compare without regard to case).</summary>
public static class AttributeUtils
{
    /// <summary>The block reference's attribute values by tag, in the order the attributes are attached.</summary>
    public static Dictionary<string, string> GetBlockRefAttribute(ObjectId blockRefId)
    {
        var values = new Dictionary<string, string>();
        using var tr = blockRefId.Database.TransactionManager.StartOpenCloseTransaction();
        var blockRef = (BlockReference)tr.GetObject(blockRefId, OpenMode.ForRead);
        foreach (ObjectId id in blockRef.AttributeCollection)
        {
            var attribute = (AttributeReference)tr.GetObject(id, OpenMode.ForRead);
            values[attribute.Tag] = attribute.TextString;
        }
        return values;
    }

    /// <summary>
    /// Sets the block reference's attributes to the values of the same tags. The attributes that its
    /// block definition defines and the reference lacks are attached first. With addMissing, a value
    /// whose tag nothing defines is attached as a new attribute at the insertion point, hidden when
    /// invisible is set. The block reference must be in the drawing.
    /// </summary>
    public static void AssignAttributeToBlock(this ObjectId blockRefId, Dictionary<string, string> values, bool addMissing = false, bool invisible = false)
    {
        var db = blockRefId.Database;
        using var tr = db.TransactionManager.StartTransaction();
        var blockRef = (BlockReference)tr.GetObject(blockRefId, OpenMode.ForWrite);
        var attributes = new Dictionary<string, AttributeReference>(StringComparer.OrdinalIgnoreCase);
        foreach (ObjectId id in blockRef.AttributeCollection)
        {
            var attribute = (AttributeReference)tr.GetObject(id, OpenMode.ForWrite);
            attributes[attribute.Tag] = attribute;
        }
        foreach (ObjectId id in (BlockTableRecord)tr.GetObject(blockRef.BlockTableRecord, OpenMode.ForRead))
        {
            if (tr.GetObject(id, OpenMode.ForRead) is not AttributeDefinition { Constant: false } definition || attributes.ContainsKey(definition.Tag)) continue;
            var attribute = new AttributeReference();
            attribute.SetAttributeFromBlock(definition, blockRef.BlockTransform);
            Attach(tr, blockRef, attribute);
            attributes[attribute.Tag] = attribute;
        }
        foreach (var pair in values)
        {
            if (attributes.TryGetValue(pair.Key, out var attribute)) attribute.TextString = pair.Value;
            else if (addMissing)
                Attach(tr, blockRef, new AttributeReference(blockRef.Position, pair.Value, pair.Key, db.Textstyle) { Invisible = invisible, Layer = blockRef.Layer });
        }
        tr.Commit();
    }

    private static void Attach(Transaction tr, BlockReference blockRef, AttributeReference attribute)
    {
        blockRef.AttributeCollection.AppendAttribute(attribute);
        tr.AddNewlyCreatedDBObject(attribute, true);
    }
}
