/*
 * Classifies a pipe junction as straight, corner, tee or cross from the pipes that meet there. The
 * tests use only the pipe count, whether the pipes are parallel or perpendicular, and whether
 * endpoints meet. IsCorner defers to IsThreeWay, so two perpendicular pipes that do not meet at
 * their ends count as a tee rather than a corner.
 */
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using System.Collections.Generic;

namespace PipeApp
{
    public static class PipeDirectionAnalyser
    {
        
        public static bool IsTwoWaysStraight(List<IPipe> pipeList)
        {
            if (pipeList.Count != 2)
                return false;

            return Check.IsParallel(pipeList[0].PipeLine, pipeList[1].PipeLine);
        }

        public static bool IsCorner(List<IPipe> pipeList)
        {
            // A corner needs exactly two perpendicular pipes that are not classed as a tee.
            if (pipeList.Count != 2 || IsThreeWay(pipeList)) return false;

            return (Check.IsPerpendicular(pipeList[0].PipeLine, pipeList[1].PipeLine));

        }

        public static bool IsThreeWay(List<IPipe> pipeList)
        {
            // Three pipes are always a tee. With two, a tee means perpendicular pipes where no
            // endpoint passes any of the four end checks below.
            if (pipeList.Count == 3) return true;

            if (pipeList.Count != 2) return false;

            if (!Check.IsPerpendicular(pipeList[0].PipeLine, pipeList[1].PipeLine)) return false;


            var pipe1 = pipeList[0].PipeLine;
            var pipe2 = pipeList[1].PipeLine;

            if (LocalUtils.IsOnEnd(pipe1.EndPoint, pipe2)) return false;
            if (LocalUtils.IsOnEnd(pipe1.StartPoint, pipe2)) return false;
            if (LocalUtils.IsOnEnd(pipe2.StartPoint, pipe1)) return false;
            if (LocalUtils.IsOnEnd(pipe2.EndPoint, pipe1)) return false;

            return true;

        }

        /// <summary>
        /// Only the count is checked, so any four pipes count as a cross.
        /// </summary>
        public static bool IsFourWay(List<IPipe> pipeList)
        {
            return pipeList.Count == 4;
        }
    }
}
