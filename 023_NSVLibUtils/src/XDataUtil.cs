using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils;

/// <summary>
/// XData kept as "key:value" strings (code 1000) under a registered application name.
/// </summary>
public static class XDataUtil
{
    /// <summary>The value read when an entity has no entry for the key.</summary>
    private const string NotSet = "Not Set";

    /// <summary>
    /// Writes the pairs as the entity's XData for the application, replacing what it held there, and
    /// registers the application name in the drawing first when it is new. The entity must be open for
    /// write; it may still be outside the drawing (then the working drawing registers the name).
    /// </summary>
    public static void SetXdata(Transaction tr, Entity entity, string app, Dictionary<string, string> values)
    {
        var db = entity.Database ?? HostApplicationServices.WorkingDatabase;
        var regApps = (RegAppTable)tr.GetObject(db.RegAppTableId, OpenMode.ForRead);
        if (!regApps.Has(app))
        {
            regApps.UpgradeOpen();
            var record = new RegAppTableRecord { Name = app };
            regApps.Add(record);
            tr.AddNewlyCreatedDBObject(record, true);
        }
        var data = new ResultBuffer(new TypedValue((int)DxfCode.ExtendedDataRegAppName, app));
        foreach (var pair in values) data.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, pair.Key + ":" + pair.Value));
        entity.XData = data;
    }

    /// <summary>
    /// The value stored under the key in the object's XData for the application (the text after the
    /// first ':'), or "Not Set" when the object has no such entry.
    /// </summary>
    public static string ReadXData(Transaction tr, ObjectId id, string app, string key)
    {
        using var data = tr.GetObject(id, OpenMode.ForRead).GetXDataForApplication(app);
        if (data == null) return NotSet;
        foreach (TypedValue value in data)
        {
            if (value.TypeCode != (short)DxfCode.ExtendedDataAsciiString || value.Value is not string text) continue;
            int colon = text.IndexOf(':');
            if (colon >= 0 && text.Substring(0, colon) == key) return text.Substring(colon + 1);
        }
        return NotSet;
    }

    /// <summary>The object's XData for the application, the application name first; empty when it has none.</summary>
    public static TypedValue[] ReadXData(ObjectId id, string app)
    {
        using var tr = id.Database.TransactionManager.StartOpenCloseTransaction();
        using var data = tr.GetObject(id, OpenMode.ForRead).GetXDataForApplication(app);
        return data?.AsArray() ?? [];
    }
}
