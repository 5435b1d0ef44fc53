/*
 * Pairs an AutoCAD line with a width as an IPipe. Equality means the two lines are the same line,
 * as judged by NSVLibUtils.Check.AreTheSameLine; width plays no part in it.
 */
using System;

using Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using AcSelect = Autodesk.AutoCAD.EditorInput.SelectionFilter;
using ApplicationServices = Autodesk.AutoCAD.ApplicationServices;
using DatabaseServices = Autodesk.AutoCAD.DatabaseServices;
using EditorInput = Autodesk.AutoCAD.EditorInput;
using Geometry = Autodesk.AutoCAD.Geometry;
using System.Runtime.CompilerServices;

namespace PipeApp
{
  public class SimplePipe : IPipe, IEquatable<IPipe>
  {
    public SimplePipe(DatabaseServices.Line pipe, double width)
    {
      PipeLine = pipe;
      Width = width;
    }
    public DatabaseServices.Line PipeLine { get; }

    public bool Equals(IPipe? other)
    {
      // A null other is never equal; otherwise other is dereferenced directly.
      if(other is null) return false;
      if(NSVLibUtils.Check.AreTheSameLine(PipeLine, other.PipeLine)) return true;
      return false;
    }
    /// <summary>
    /// Both operators forward to Equals, so they share its rule that width is ignored.
    /// </summary>
    public static bool operator ==(SimplePipe pipe1, SimplePipe pipe2) => pipe1.Equals(pipe2);
    public static bool operator !=(SimplePipe pipe1, SimplePipe pipe2) => !pipe1.Equals(pipe2);
    public double Width { get; }
  }
}
