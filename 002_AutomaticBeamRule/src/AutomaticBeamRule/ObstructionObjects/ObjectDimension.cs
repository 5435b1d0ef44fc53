/*
 * Measures an obstruction's size. X and Y are the width and height of the entity's bounding box,
 * and Z is a thickness read from its extended data. Z can be read inside a caller's transaction or
 * in one it opens itself on the active document. Both paths give 0 when the value is missing or
 * not a number, and scale it by 25.4 when the unit setting is CENT.
 */
using AutomaticBeamRule.ObstructionObjects;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using PelnoFen.Enums;
using Autodesk.AutoCAD.Geometry;

using System;
using Autodesk.AutoCAD.Runtime;
using NSVLibUtils;
using NSVLibUtils.Welmebex;

using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace AutomaticBeamRule.ObstructionObjects;

internal class ObjectDimension : IObjectDimension
{
    public double X { get; }

    public double Y { get; }

    public double Z { get; }

    /// <summary>
    /// Takes the sizes as given, with no drawing access.
    /// </summary>
    public ObjectDimension(double x, double y, double z)
    {
        X = x; 
        Y = y;
        Z = z;
    }
    public ObjectDimension(Entity objEntity)
    {
        X = GetXFromEntity(objEntity);
        Y = GetYFromEntity(objEntity);
        Z = GetZFromEntity(objEntity);

    }
    /// <summary>
    /// Use this form while a transaction is already open, so the thickness is read through it
    /// rather than through a new one.
    /// </summary>
    public ObjectDimension(Transaction tr,Entity objEntity)
    {
        X = GetXFromEntity(objEntity);
        Y = GetYFromEntity(objEntity);
        Z = GetZFromEntity(tr ,objEntity);

    }

    private double GetZFromEntity(Transaction tr , Entity objEntity)
    {
        Document doc = AcadApp.DocumentManager.MdiActiveDocument;
        Database db = doc.Database;

        double  thickness = 0 ;
        // Any failure, whether reading the key or parsing its text, ends in 0 rather than an
        // exception.
        try
        {
            thickness = double.Parse(XDataUtil.ReadXData(tr ,objEntity.ObjectId, NSVRegAppNames.NSV_XDATA_3.ToString(), "Thickness"));
            } 
        catch
        {
            return 0 ; 
        }
        
        // Example: a stored Thickness of 2 gives 2, or 50.8 when the unit is CENT.
        if (InputData.Unit != Unit.CENT)
            return thickness;


        else
            return 25.4 * thickness;
    }
    private double GetZFromEntity(Entity objEntity)
    {
        Document doc = AcadApp.DocumentManager.MdiActiveDocument;
        Database db = doc.Database;

        double  thickness = 0 ;

        // Opens its own transaction; the finally commits it even when the catch returns 0.
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            try
            {
                thickness = double.Parse(XDataUtil.ReadXData(tr ,objEntity.ObjectId, NSVRegAppNames.NSV_XDATA_3.ToString(), "Thickness"));
            } 
            catch
            {
                return 0 ; 
            }
            finally
            {
            tr.Commit();
            }

            
        }
        
        
        if (InputData.Unit != Unit.CENT)
            return thickness;


        else
            return 25.4 * thickness;
    }

    private double GetYFromEntity(Entity objEntity)
    {
        // Example: extents from (1,2) to (5,8) give Y = 6 and, in GetXFromEntity, X = 4; Math.Abs
        // keeps both non-negative.
        return Math.Abs( objEntity.GeometricExtents.MinPoint.Y - objEntity.GeometricExtents.MaxPoint.Y);
    }

    private double GetXFromEntity(Entity objEntity)
    {
        return  Math.Abs(objEntity.GeometricExtents.MinPoint.X - objEntity.GeometricExtents.MaxPoint.X);
    }
}
