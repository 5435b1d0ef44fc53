/*
 * Collects the lines found in a small crossing window around a picked point and wraps each one as
 * a SimplePipe with a width. FindPipe builds the window and asks FilterSelection for the lines
 * inside it. It copies each line through GetEntity and gets its width from TryGetWidth, which
 * reads the first related polyline that FilterSelection returns or falls back to 1. Each entity is
 * read in its own short transaction on the active document.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices.Core;
using PipeApp;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;

namespace PipeApp
{
    class PipeFinder
    {
        public List<IPipe> FindPipe(Point3d selectedPoint)
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            List<IPipe> simplePipe = new List<IPipe>();

            // A null result from the window query stops the whole search with an exception, while
            // an empty collection just gives an empty list.
            ObjectIdCollection pipesIn = FilterSelection.GetPipeInWindow(ed, CreateCrossingWindow(selectedPoint));
            if(pipesIn == null)
            {
                throw new Exception("insertion Point was on a pipe.");
            }

            foreach (ObjectId objeto in pipesIn)
            {
                // Each id from the window query is cast to Line, so any other entity type makes
                // this cast throw.
                Autodesk.AutoCAD.DatabaseServices.Line mainPipe = (Autodesk.AutoCAD.DatabaseServices.Line)GetEntity(objeto);

                IPipe pipe;
                double width;
                if (TryGetWidth(mainPipe, out width)) 
                {
                    pipe = new SimplePipe(mainPipe, width);
                }
                else
                {
                    pipe = new SimplePipe(mainPipe, 1);
                }
                simplePipe.Add(pipe);
            }
            return simplePipe;
        }
        
        private bool TryGetWidth(Autodesk.AutoCAD.DatabaseServices.Line mainPipe, out double width)
        {
            ObjectIdCollection prettyPipe = FilterSelection.GetPrettyPipe(Application.DocumentManager.MdiActiveDocument.Editor, mainPipe);
            if(prettyPipe == null || prettyPipe.Count == 0)
            {
                width = 1;
                return false;
            }
            // Only the first related polyline counts, and its width is the start width at vertex
            // 0.
            Polyline polyLine = (Polyline)GetEntity(prettyPipe[0]);
            width = polyLine.GetStartWidthAt(0);
            return true;
        }

        private Entity GetEntity(ObjectId obj)
        {
            Entity? entidade;

            using (Transaction tx = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                // The object is cloned before the transaction closes, so the returned entity can
                // still be read after Commit and disposal.
                entidade = tx.GetObject(obj, OpenMode.ForRead).Clone() as Entity;
                tx.Commit();
            }

            return entidade;
        }
        private Tuple<Point3d, Point3d> CreateCrossingWindow(Point3d windowCenter)
        {
            // The corners are the center plus and minus 8 on every axis, so a center of (10,0,0)
            // gives (18,8,8) and (2,-8,-8).
            Point3dCollection window = new Point3dCollection();
            Point3d p1 = windowCenter.Add(new(8, 8, 8));
            window.Add(p1);
            window.Add(p1.Add(new(-16, -16, -16)));
            return new Tuple<Point3d, Point3d>(window[0], window[1]);
        }
    }
}
