using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using PelnoFen.Enums;




namespace Design_Assistant.CeilingPocketApp
{
    /// <summary>
    /// The EntityJig class is used to drag AutoCAD entities
    /// and is subclassed by the JigDBText class
    /// </summary>
    class JigDBtext : EntityJig
    {

        private Point3d _movingPoint;

        /// <summary>
        /// get the entity being dragged
        /// </summary>
        public DBText _dbText => Entity as DBText;

        /// <summary>
        /// Constructor of the JigDBtext class
        /// </summary>
        public JigDBtext()
            : base(new DBText())
        {
            this._movingPoint = new Point3d(0, 0, 0);
        }

        /// <summary>
        /// Drags the ceiling pocket tag and adds it to the current space
        /// when the position has been picked.
        /// </summary>
        public void Dragger()
        {
            Document dbdocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;

            // Tag height is 180 drawing units in metric and 7 in imperial.
            if (InputData.Unit == Unit.Metric)
                _dbText.Height = 180;
            else
                _dbText.Height = 7;

            _dbText.TextString = "C.P.";

            // The transaction is committed even when the drag is cancelled; the text is added only
            // on a confirmed pick.
            using (Transaction tr = dbdocument.Database.TransactionManager.StartTransaction())
            {
                BlockTableRecord space =
                    tr.GetObject(dbdocument.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                // The text follows the cursor during the drag and ends where the point was
                // accepted.
                if (dbdocument.Editor.Drag(this).Status == PromptStatus.OK)
                {
                    DBText dbText = _dbText;
                    space.AppendEntity(dbText);
                    tr.AddNewlyCreatedDBObject(dbText, true);
                }
                tr.Commit();
            }
        }


        /// <summary>
        /// Jigs have two parts: the sampler and the update
        /// The sampler is called each time the user moves the input device,
        /// such as the mouse.
        /// It acquires the cursor point and moves the text there,
        /// returning NoChange when the point has not moved.
        /// </summary>
        /// <param name="prompts"></param>
        /// <returns></returns>
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {

            JigPromptPointOptions pointOptions = new JigPromptPointOptions("\nSet tag position:");
            PromptPointResult result = prompts.AcquirePoint(pointOptions);

            // Returning NoChange for an unmoved cursor avoids redrawing the text needlessly.
            if (result.Value.IsEqualTo(_movingPoint))
                return SamplerStatus.NoChange;
            _movingPoint = result.Value;
            _dbText.Position = _movingPoint;
            return SamplerStatus.OK;
        }

        /// <summary>
        /// The update part of the JIG is to update all parameters which dictate
        /// the result of the Jig (the appearance of the dragged entity), within 
        /// the entity being dragged.
        /// This subclass simply returns true.
        /// </summary>
        /// <returns></returns>
        protected override bool Update()
        {
            // Sampler already sets the position, so there is nothing left to update.
            return true; ;
        }
    }
}
