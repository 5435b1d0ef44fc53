/*
 * Holds one room's walls and soffit structures and the rules derived from them, and publishes both
 * to the static Structures holder. Each constructor sets RoomWalls and builds soffits with
 * BasicSoffitStructureCreator. Except for the checking constructor, it then evaluates SmallRoom
 * and CeilingPocket against the partly built object. Every constructor reads the rotated-sprinkler
 * state and creates a BaseLineSetter. SetSprinkler is called afterwards to choose the base line
 * and sprinkler rotation and to refine the soffits with AdvancedSoffitStuctureCreator.
 * Constructors also change AutoCAD's session-wide Tolerance.Global, and the ceiling-pocket rule
 * can change InputData.SprinklerOrientation.
 */
using NSVLibUtils;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace Design_Assistant
{
    public class WallsAndSoffits
    {
        /// <summary>
        /// Both fields capture the document that is active when the object is created, and later
        /// reads keep using it.
        /// </summary>
        private Document _doc = Application.DocumentManager.MdiActiveDocument;
        private Database _db = Application.DocumentManager.MdiActiveDocument.Database;
        private BaseLineSetter _baseline { get; set; }
        /// <summary>
        /// A null HasRotated marks the value as not yet computed.
        /// </summary>
        private (bool? HasRotated, double RotationAngle) _hasRotatedSprinklerInRoom;
        public List<SoffitStructure> SoffitStructures { get; set; } = new List<SoffitStructure>();
        public RoomWalls RoomWalls { get; set; }
        public (Line Line, bool Apply, Region Region) BaseLine;
        public bool UseModifiedBasePCA { get; set; } = false;
        public CeilingPocket CeilingPocketRule { get; private set; }
        public bool IsSmallRoom { get; private set; } = false;
        public CheckBaseSoffit BaseSoffitPendentRule { get; private set; }
        /// <summary>
        /// Scans the block references inside the wall outline for a SideLong sprinkler and caches
        /// the answer, depending on room size.
        /// </summary>
        public (bool HasRotated, double RotationAngle) HasRotatedSprinklerInRoom
        {
            get
            {
                if (_hasRotatedSprinklerInRoom.HasRotated.HasValue)
                {
                    return (_hasRotatedSprinklerInRoom.HasRotated.Value, _hasRotatedSprinklerInRoom.RotationAngle);
                }

                var blockIdsInWall = new BlocksToWatchout(_doc, RoomWalls.Polyline).BlockRefIdCollection;
                // For a room that isn't small, the cache is set before the scan, so later reads
                // reuse this call's result whatever it is.
                if (!IsSmallRoom)
                {
                    _hasRotatedSprinklerInRoom = (false, 0);
                }

                using (Transaction tr = _db.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId blockId in blockIdsInWall)
                    {
                        // Every block in the wall must carry parseable orientation and rotation
                        // xdata under "Layout App". Otherwise this throws, and since constructors
                        // read this property, construction fails too.
                        if (!System.Enum.TryParse(XDataUtil.ReadXData(tr, blockId, "Layout App", "orientation"), out SprinklerOrientation orientation))
                        {
                            throw new System.Exception("sprinkler orientation not set correctly");
                        }
                        if (!double.TryParse(XDataUtil.ReadXData(tr, blockId, "Layout App", "rotation"), out var rotationAngle))
                        {
                            throw new System.Exception("sprinkler rotation not set correctly");
                        }
                        // The first SideLong block wins, and its rotation is cached with it.
                        if (orientation == SprinklerOrientation.SideLong)
                        {
                            _hasRotatedSprinklerInRoom = (true, rotationAngle);
                            return (true, rotationAngle);
                        }
                    }
                }
                // For a small room this result isn't cached, so the next read scans the blocks
                // again.
                return (false, 0);
            }
            set
            {
                // Assigning any value marks the cache as filled.
                _hasRotatedSprinklerInRoom = (value.HasRotated, value.RotationAngle);
            }
        }

        public double SprinklerRotation { get; set; }

        public WallsAndSoffits(RoomWalls roomWalls, bool considerSoffit, List<Polyline> soffitPolylines = null)
        {
            // Tolerance.Global is AutoCAD session state, so this tighter tolerance affects all
            // later geometry comparisons, not only this object.
            Tolerance.Global = new Tolerance(0.000001, 0.00001);
            RoomWalls = roomWalls;

            if (considerSoffit)
            {
                // The true flag goes with a cancel check: if the user cancels, construction stops
                // with OperationCanceledException.
                var soffitCreator = new BasicSoffitStructureCreator(soffitPolylines, roomWalls, true);
                if (soffitCreator.Status == PromptStatus.Cancel)
                {
                    throw new System.OperationCanceledException("Basic soffit structure was not created becuase user canceled!");
                }
                SoffitStructures = soffitCreator.Result;
            }

            // SmallRoom receives this object after RoomWalls and SoffitStructures are set.
            SmallRoom smallRoom = new SmallRoom(this);
            if (smallRoom.Apply)
            {
                IsSmallRoom = true;
            }
            // CeilingPocketRule is always null at this point, so it is always built. When it
            // applies, the global orientation becomes SideLong, and SetSprinkler later reads that
            // value.
            if (CeilingPocketRule == null)
            {
                CeilingPocketRule = new CeilingPocket(this);
                if (CeilingPocketRule.Apply)
                {
                    InputData.SprinklerOrientation = SprinklerOrientation.SideLong;
                }
            }
            // The discard forces the getter to run now, after IsSmallRoom is final, because the
            // getter's caching depends on it.
            _ = HasRotatedSprinklerInRoom;
            _baseline = new BaseLineSetter(RoomWalls, SoffitStructures);
            Structures.Wall = RoomWalls;
            Structures.SoffitStructutes = SoffitStructures;
        }
        public WallsAndSoffits(RoomWalls roomWalls, bool considerSoffit, bool isChecking, List<Polyline> soffitPolylines = null)
        {
            // The tolerance is changed only when isChecking is set.
            if (isChecking)
            {
                Tolerance.Global = new Tolerance(0.000001, 0.00001);
            }
            RoomWalls = roomWalls;

            if (considerSoffit)
            {
                // This passes a false flag and doesn't check Status. CeilingPocketRule and
                // IsSmallRoom keep their defaults, so the getter below caches (false, 0) before
                // its scan.
                SoffitStructures = new BasicSoffitStructureCreator(soffitPolylines, roomWalls, false).Result;
            }

            _ = HasRotatedSprinklerInRoom;
            _baseline = new BaseLineSetter(RoomWalls, SoffitStructures);
            Structures.Wall = RoomWalls;
            Structures.SoffitStructutes = SoffitStructures;
        }
        public WallsAndSoffits(bool considerSoffits, Point3d? fixedFirstPoint = null, bool drawUnAligned = false)
        {
            Tolerance.Global = new Tolerance(0.000001, 0.00001);
            try
            {
                // RoomWalls is built from the arguments alone, with no polyline given, and no
                // soffit polylines are passed to the creator below.
                RoomWalls = new RoomWalls(considerSoffits, fixedFirstPoint, drawUnAligned);
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
            if (considerSoffits)
            {
                var soffitCreator = new BasicSoffitStructureCreator(null, RoomWalls, true);
                if (soffitCreator.Status == PromptStatus.Cancel)
                {
                    throw new System.OperationCanceledException("Basic soffit structure was not created becuase user canceled!");
                }
                SoffitStructures = soffitCreator.Result;
            }

            SmallRoom smallRoom = new SmallRoom(this);
            if (smallRoom.Apply)
            {
                IsSmallRoom = true;
            }
            if (CeilingPocketRule == null)
            {
                CeilingPocketRule = new CeilingPocket(this);
                if (CeilingPocketRule.Apply)
                {
                    InputData.SprinklerOrientation = SprinklerOrientation.SideLong;
                }
            }
            _ = HasRotatedSprinklerInRoom;
            _baseline = new BaseLineSetter(RoomWalls, SoffitStructures);
            Structures.Wall = RoomWalls;
            Structures.SoffitStructutes = SoffitStructures;
        }
        public void SetSprinkler()
        {
            // The base line follows the current global orientation, and the rotation is derived
            // from that base line. The refined soffits depend on both.
            BaseLine = _baseline.SetNewBaseLine(InputData.SprinklerOrientation);
            SprinklerRotation = Design_Assistant.SprinklerRotation.Find(RoomWalls, BaseLine, InputData.SprinklerOrientation);
            try
            {
                SoffitStructures = new AdvancedSoffitStuctureCreator(RoomWalls.Polyline).GetResult(SoffitStructures, BaseLine, SprinklerRotation);
                // CheckBaseSoffit is built only after SoffitStructures has been replaced, so it
                // sees the refined structures.
                BaseSoffitPendentRule = new CheckBaseSoffit(this);
                Structures.SoffitStructutes = SoffitStructures;
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }

        public void SetSprinkler(Point3d sprinklerPosition)
        {
            // Here the base line is found from the given sprinkler position instead of the
            // orientation.
            BaseLine = _baseline.FindBaseline(sprinklerPosition);
            SprinklerRotation = Design_Assistant.SprinklerRotation.Find(RoomWalls, BaseLine, InputData.SprinklerOrientation);
            try
            {
                SoffitStructures = new AdvancedSoffitStuctureCreator(RoomWalls.Polyline).GetResult(SoffitStructures, BaseLine, SprinklerRotation);
                // Unlike the overload above, this overload leaves Structures.SoffitStructutes
                // holding the previously published list.
                BaseSoffitPendentRule = new CheckBaseSoffit(this);
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
    }
}
