/*
 * Gives callers one entry point for getting column outlines, either by selecting existing geometry
 * through BlockSelector or by drawing a rectangle through ColumnCreator. ShowForm is cleared at
 * the start of each call and then set from that call's result, so it only reflects the most recent
 * prompt.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using PelnoFen.Enums;
using NSVLibUtils;

namespace GardaVik.Column
{
    public class ColumnDefiner
    {
        #region Properties

        private readonly Unit _unit;

        private readonly bool _enableShowForm;

        public bool ShowForm { get; protected set; }

        #endregion

        public ColumnDefiner(Unit unit, bool enableShowForm = false)
        {
            _unit = unit;
            _enableShowForm = enableShowForm;
        }


        /// <summary>
        /// Select Columns which can user manually adjust before creating for analysis.
        /// </summary>
        /// <returns></returns>
        public List<Polyline> SelectColumns()
        {
            ShowForm = false;

            var polylines = BlockSelector.SelectRawColumns(out PromptStatus status, _enableShowForm, out bool showForm);

            ShowForm = showForm;

            if (polylines == null)
            {
                return null;
            }
            // ConvertAll with an identity function returns a new list holding the same polyline
            // objects.
            return polylines.ConvertAll(item => item);
        }

        #region Create Column

        /// <summary>
        /// Crate Column as Polyline for Analysis.
        /// </summary>
        /// <returns></returns>
        public List<Polyline> CreateColumn()
        {
            ShowForm = false;
            Polyline column = ColumnCreator.CreateColumn(out PromptStatus status, _enableShowForm, out bool showForm);
            ShowForm = showForm;
            // Returns an empty list rather than null on cancel or keyword, unlike SelectColumns,
            // so callers must check differently for the two methods.
            if (column == null)
            {
                return new List<Polyline>();
            }
            return new List<Polyline> { column };
        }
        #endregion
    }
}
