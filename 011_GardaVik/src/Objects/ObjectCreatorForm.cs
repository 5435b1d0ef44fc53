/*
 * Lets the user pick a kind of building object with radio buttons, then either draw it in the
 * active AutoCAD drawing or turn selected drawing entities into it. Each resulting shape goes to
 * NSVDBResidentObjCreator along with its type, thickness, elevation and unit. The CheckedChanged
 * handlers keep the Location and Object Data choices in line with the chosen type, and
 * DetermineObjectType reads that combination back into an ObjectType whenever a button is clicked.
 * Draw collects geometry through editor prompts: circles, corner rectangles, or a center line
 * widened into a rectangle by CreateRectangularOutline. Select reuses selected outlines as they
 * are, or widens selected long objects the same way.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen.Enums;
using Gile.AutoCAD.R20.Geometry;
using System.Windows.Forms;
using Color = System.Drawing.Color;
using PelnoFen.Enums.BRAVOTRAObjects;
using System;
using System.Linq;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using StandardUtils.BRAVOTRAObjects;

namespace GardaVik.Objects
{
    internal partial class ObjectCreatorForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// When false, the Diffuser, Fire Place and Oven handlers clear and disable Wall and force
        /// Open, so the wall-mounted diffuser and recessed fireplace types cannot be chosen.
        /// </summary>
        private bool _canUseWall;
        /// <summary>
        /// Chooses the text of the two unit labels in Load (anything other than Unit.Inch shows mm)
        /// and is handed unchanged to every NSVDBResidentObjCreator call.
        /// </summary>
        private Unit _unit;

        /// <summary>
        /// canUseWall defaults to true, which leaves the Wall option open for every type that
        /// offers it.
        /// </summary>
        public ObjectCreatorForm(Unit unit, bool canUseWall = true)
        {
            _canUseWall = canUseWall;
            _unit = unit;
            InitializeComponent();
        }

        private void RoomInputsForm_Load(object sender, EventArgs e)
        {
            // Each of the four group boxes is painted by DrawGroupBox instead of its default look.
            this.groupBoxLocation.Paint += blueGroupBox_Paint;
            this.objectType.Paint += blueGroupBox_Paint;
            this.groupBoxData.Paint += blueGroupBox_Paint;
            this.objectGroupBox.Paint += blueGroupBox_Paint;

            // KeyPreview lets the form see key presses before the focused control does, so
            // Inputs_KeyDown can close it on Escape from anywhere in the form.
            this.KeyPreview = true;
            // Only the wattage box gets the digit filter; elevation and thickness accept any text
            // and are checked later by GetObjectInfo.
            this.Wattage_Numeric.KeyPress += TextBox_KeyPress;
            // Checking Lighting runs rdnLighting_CheckedChanged, so the form opens with the
            // location group disabled, the data group enabled, the wattage box live and Circular
            // selected.
            rdnLighting.Checked = true;
            rdnCircular.Checked = true;
            if (_unit == Unit.Inch)
            {
                lblElevation_Unit.Text = "inch";
                lblThickness_unit.Text = "inch";
            }
            else
            {
                lblElevation_Unit.Text = "mm";
                lblThickness_unit.Text = "mm";

            }
        }

        /// <summary>
        /// A sender that is not a GroupBox becomes null, and DrawGroupBox then draws nothing.
        /// </summary>
        private void blueGroupBox_Paint(object? sender, PaintEventArgs e)
        {
            GroupBox? g = sender as GroupBox;
            DrawGroupBox(g, e.Graphics, Color.FromArgb(21, 87, 138), Color.SteelBlue);
        }

        /// <summary>
        /// Draws the frame as separate lines so the top edge leaves a gap for the caption, with the
        /// frame's top at half the caption height so the line runs through the middle of the text.
        /// Example: a caption 16 high on a box 155 by 62 gives a frame from y 8 to y 61 and from x
        /// 0 to x 154.
        /// </summary>
        private void DrawGroupBox(GroupBox? box, System.Drawing.Graphics g, Color textColor, Color borderColor)
        {
            if (box != null)
            {
                System.Drawing.Brush aFontBrush = new System.Drawing.SolidBrush(textColor);
                System.Drawing.Pen aBorderPen = new System.Drawing.Pen(new System.Drawing.SolidBrush(borderColor));
                System.Drawing.SizeF aStrSize = g.MeasureString(box.Text, box.Font);
                System.Drawing.Rectangle aLineRectangle = new System.Drawing.Rectangle(box.ClientRectangle.X, box.ClientRectangle.Y + (int)(aStrSize.Height / 2), box.ClientRectangle.Width - 1, box.ClientRectangle.Height - (int)(aStrSize.Height / 2) - 1);
                // Clearing first wipes whatever default border and caption were painted, so only
                // the caption and lines drawn below remain visible.
                g.Clear(this.BackColor);
                g.DrawString(box.Text, box.Font, aFontBrush, box.Padding.Left, 0);
                g.DrawLine(aBorderPen, aLineRectangle.Location,
                                        new System.Drawing.Point(aLineRectangle.X, aLineRectangle.Y + aLineRectangle.Height));
                g.DrawLine(aBorderPen, new System.Drawing.Point(aLineRectangle.X + aLineRectangle.Width, aLineRectangle.Y),
                                        new System.Drawing.Point(aLineRectangle.X + aLineRectangle.Width, aLineRectangle.Y + aLineRectangle.Height));
                g.DrawLine(aBorderPen, new System.Drawing.Point(aLineRectangle.X, aLineRectangle.Y + aLineRectangle.Height),
                                        new System.Drawing.Point(aLineRectangle.X + aLineRectangle.Width, aLineRectangle.Y + aLineRectangle.Height));
                // The top edge comes in two pieces: from the left corner to the caption start,
                // then from the caption end (left padding plus measured text width) to the right
                // corner.
                g.DrawLine(aBorderPen, new System.Drawing.Point(aLineRectangle.X, aLineRectangle.Y),
                                        new System.Drawing.Point(aLineRectangle.X + box.Padding.Left, aLineRectangle.Y));
                g.DrawLine(aBorderPen, new System.Drawing.Point(aLineRectangle.X + box.Padding.Left + (int)(aStrSize.Width), aLineRectangle.Y),
                                        new System.Drawing.Point(aLineRectangle.X + aLineRectangle.Width, aLineRectangle.Y));


            }
        }

        /// <summary>
        /// Reads the type and both numbers once, then splits into two paths. Cable tray, pipe and
        /// truss are picked with LongObjectSelector and widened into rectangles. Every other type,
        /// TEE_JOIST included, goes through the raw block selection and is rebuilt as a circle or
        /// polyline by its offset shape.
        /// </summary>
        private void btnSelect_Click(object sender, EventArgs e)
        {
            var ot = DetermineObjectType();
            (double elevation, double thickness) = GetObjectInfo();
            if (ot == ObjectType.CABLE_TRAY || ot == ObjectType.PIPE || ot == ObjectType.TEE_TRUSS)
            {
                var objSelector = new LongObjectSelector(ot);
                var selectedObjects = objSelector.SelectObjects();

                double sh_width = 0;
                // The width is asked once, only when something was selected, and serves every
                // selected object; with an empty selection it stays 0 and the loop below has
                // nothing to widen.
                if (selectedObjects != null && selectedObjects.Count() > 0)
                {
                    //get object width
                    sh_width = GetObjectWidth();
                    // -1 is GetObjectWidth's cancel signal, so cancelling the width prompt creates
                    // nothing.
                    if (sh_width == -1)
                        return;
                }
                // The null check can come after the width prompt because that prompt only runs for
                // a non-null, non-empty result.
                if (selectedObjects == null)
                    return;
                foreach (var selectedObj in selectedObjects)
                {
                    // Each selected object is used as a center line: its first two vertices and
                    // the shared width give the rectangle.
                    NSVDBResidentObjCreator.CreatePolyline(CreateRectangularOutline(selectedObj, sh_width), ot, thickness, elevation, _unit);
                }

            }
            else
            {
                //get objects
                using (var tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
                {
                    // The selection runs inside the transaction, which is committed only after
                    // every selected object has been handled.
                    var selectedObjects = GardaVik.Column.BlockSelector.SelectRawColumns(out PromptStatus status, false, out bool user_terminate_selection, "Objects");
                    if (selectedObjects != null)
                    {
                        foreach (var selectedObj in selectedObjects)
                        {
                            // The type check sits inside the loop, so an undefined type prints its
                            // message once per selected object and creates nothing.
                            if (ot == ObjectType.UNDEFINED)
                            {
                                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Couldnt determine object Type");
                                continue;
                            }

                            // GetOffsetShape decides by type alone: a circle shape turns the
                            // selected outline into a circle, and any other shape reuses the
                            // outline itself.
                            if (BRAVOTRAObjectGeometrics.GetOffsetShape(ot) == OffsetShape.CIRCLE)
                            {
                                NSVDBResidentObjCreator.CreateCircle(GetCircleBasedOnBlock(selectedObj), ot, thickness, elevation, _unit);
                            }
                            else
                                NSVDBResidentObjCreator.CreatePolyline(selectedObj, ot, thickness, elevation, _unit);

                        }

                    }
                    tr.Commit();
                }
            }
        }

        /// <summary>
        /// Uses the first segment's length as the diameter and the outline's centroid as the
        /// center, so a 10 by 10 square outline gives a circle of radius 5 at the square's middle.
        /// For a non-square rectangle only the first side counts.
        /// </summary>
        private Circle GetCircleBasedOnBlock(Polyline boundingBox)
        {
            double length = boundingBox.GetLineSegmentAt(0).Length;
            Circle circle = new Circle(boundingBox.Centroid(), Vector3d.ZAxis, length / 2);
            return circle;
        }

        /// <summary>
        /// Two prompts: the center, then a second point rubber-banded from the center, and the
        /// radius is their distance. Example: center (0,0) and point (3,4) give radius 5.
        /// Cancelling either prompt returns null, which btnDraw_Click skips.
        /// </summary>
        private Circle CreateCircle()
        {
            Circle circle = new Circle();
            PromptPointOptions promptOptions = new PromptPointOptions("\nSelect diffuser center point:");
            PromptPointResult promptResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(promptOptions);
            if (promptResult.Status != PromptStatus.OK) return null;

            circle.Center = promptResult.Value;

            promptOptions.Message = "\nSelect radius:";
            promptOptions.BasePoint = promptResult.Value;
            promptOptions.UseBasePoint = true;

            promptResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(promptOptions);
            if (promptResult.Status != PromptStatus.OK) return null;

            circle.Radius = promptResult.Value.DistanceTo(circle.Center);

            return circle;
        }

        /// <summary>
        /// Orders the two picked corners into lower-left and upper-right, so the vertices always
        /// run lower-left, lower-right, upper-right, upper-left whichever way the user dragged.
        /// Example: first (10,5) and opposite (2,8) give (2,5), (10,5), (10,8), (2,8).
        /// </summary>
        private Polyline CreateRectangularPolylines()
        {
            // Prompt the user for the first corner of the rectangle
            PromptPointResult result = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint("\nEnter first corner: ");
            // A cancelled prompt at either corner returns null, and callers create nothing.
            if (result.Status != PromptStatus.OK) return null;

            // Get the coordinates of the first corner
            Point3d firstCorner = result.Value;

            // Prompt the user for the opposite corner
            PromptCornerOptions options = new PromptCornerOptions("\nEnter second corner: ", firstCorner);
            options.UseDashedLine = true;
            result = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetCorner(options);
            if (result.Status != PromptStatus.OK) return null;
            Point3d oppositeCorner = result.Value;

            // Calculate the four corners of the rectangle
            Point2d corner1 = new Point2d(firstCorner.X < oppositeCorner.X ? firstCorner.X : oppositeCorner.X, firstCorner.Y < oppositeCorner.Y ? firstCorner.Y : oppositeCorner.Y);
            Point2d corner2 = new Point2d(firstCorner.X > oppositeCorner.X ? firstCorner.X : oppositeCorner.X, firstCorner.Y > oppositeCorner.Y ? firstCorner.Y : oppositeCorner.Y);


            // Create a closed polyline representing the rectangle
            Polyline rectangle = new Polyline();
            rectangle.AddVertexAt(0, corner1, 0, 0, 0);
            rectangle.AddVertexAt(1, new Point2d(corner2.X, corner1.Y), 0, 0, 0);
            rectangle.AddVertexAt(2, corner2, 0, 0, 0);
            rectangle.AddVertexAt(3, new Point2d(corner1.X, corner2.Y), 0, 0, 0);

            // Closed supplies the fourth side back to the first vertex, so four vertices describe
            // the whole rectangle.
            rectangle.Closed = true;

            return rectangle;
        }

        /// <summary>
        /// Each case uses its own prompt helper, and a null result from any helper means the user
        /// cancelled, so nothing is created.
        /// </summary>
        private void btnDraw_Click(object sender, EventArgs e)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            Database db = doc.Database;
            // The boxes are read while the form is still shown, so text that is no number leaves
            // it open with a message.
            double elevation, thickness;
            try { (elevation, thickness) = GetObjectInfo(); }
            catch (FormatException) { MessageBox.Show("Elevation and thickness must be numbers!"); return; }
            this.Hide();

            // A lighting wattage that fails to parse or reaches 500 shows its message from
            // DetermineObjectType while the form is hidden, then returns UNDEFINED and draws
            // nothing.
            var type = DetermineObjectType();

            switch (type)
            {
                // An undefined type or a cancelled fan point draws nothing; the form is shown
                // again all the same.
                case ObjectType.UNDEFINED:
                    break;

                case ObjectType.CEILING_FAN:
                    PromptPointResult result = ed.GetPoint("\nSelect ceiling fan Center point:");
                    if (result.Status != PromptStatus.OK) break;

                    Circle ceilingFan = new Circle(result.Value, Vector3d.ZAxis, 1); //  1 inch or 1mm radius

                    NSVDBResidentObjCreator.CreateCircle(ceilingFan, type, thickness, elevation, _unit);
                    break;
                // Circular lights and the circular diffuser share the two-click circle from
                // CreateCircle.
                case ObjectType.LOW_WATTAGE_MED_EXHAUST:
                case ObjectType.HIGH_WATTAGE_MED_EXHAUST:
                case ObjectType.DEFUSER_CIRCULAR:
                    Circle? circle = CreateCircle();
                    if (circle != null)
                    {
                        NSVDBResidentObjCreator.CreateCircle(circle, type, thickness, elevation, _unit);
                    }
                    break;
                // Every rectangular type, the wall and fireplace variants included, is drawn as a
                // corner-to-corner rectangle.
                case ObjectType.OVEN_WALL:
                case ObjectType.HIGH_WATTAGE_MED_RECTANGULAR:
                case ObjectType.LOW_WATTAGE_MED_RECTANGULAR:
                case ObjectType.DEFUSER_RECTANGULAR:
                case ObjectType.DEFUSER_RECTANGULAR_WALL:
                case ObjectType.FIREPLACE_RECESSED:
                case ObjectType.FIREPLACE_OPEN:
                    Polyline? rect = CreateRectangularPolylines();
                    if (rect != null)
                    {
                        NSVDBResidentObjCreator.CreatePolyline(rect, type, thickness, elevation, _unit);
                    }
                    break;
                // Long objects let the user choose between a widened center line and a plain
                // corner rectangle.
                case ObjectType.CABLE_TRAY:
                case ObjectType.PIPE:
                case ObjectType.TEE_JOIST:
                case ObjectType.TEE_TRUSS:
                    var shape = PromptCableTray();
                    if (shape != null)
                        NSVDBResidentObjCreator.CreatePolyline(shape, type, thickness, elevation, _unit);
                    break;
                default:
                    {
                        MessageBox.Show("Undefined object type!");
                        break;
                    }
            }
            this.Show();
        }

        /// <summary>
        /// An empty box counts as 0. Any other text goes through double.Parse and throws on text
        /// that is not a number, which the caller reports.
        /// </summary>
        private (double elevation, double thickness) GetObjectInfo()
        {
            var elevation_str = elevation_txtBox.Text;
            var thickness_str = thickness_txtBox.Text;

            double elevation = 0;
            // Comparing with "" is what makes an empty box mean 0; a box holding only spaces is
            // not empty and goes to double.Parse.
            if (elevation_str != "")
            {
                elevation = double.Parse(elevation_str);
            }

            double thickness = 0;
            if (thickness_str != "")
            {
                thickness = double.Parse(thickness_str);
            }

            return (elevation, thickness);
        }

        /// <summary>
        /// Only the exact keyword Line picks the center-line method, and any other OK result builds
        /// a corner rectangle. A cancelled keyword prompt returns null.
        /// </summary>
        private Polyline PromptCableTray()
        {
            var options = Application.DocumentManager.MdiActiveDocument.Editor.GetKeywords("Drawing method:[Line/Rectangle]", new string[] { "Line", "Rectangle" });
            if (options.Status != PromptStatus.OK) return null;

            if (options.StringResult == "Line")
            {
                return CreateLinearPolyline();
            }
            else
                return CreateRectangularPolylines();
        }

        /// <summary>
        /// The two picked points form a temporary two-vertex polyline, used only as the center line
        /// for CreateRectangularOutline. The width prompt comes after both points, and cancelling
        /// any of the three prompts returns null.
        /// </summary>
        private Polyline CreateLinearPolyline()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            var input_options = doc.Editor.GetPoint("\n specify beam center line star point");
            if (input_options.Status != PromptStatus.OK) return null;
            var pl_line = new Polyline();
            pl_line.AddVertexAt(0, input_options.Value.Convert2d(), 0, 0, 0);

            var center_line_options = new PromptPointOptions("\n specify beam center line end point");
            center_line_options.UseBasePoint = true;
            center_line_options.UseDashedLine = true;
            // The end-point prompt draws a dashed rubber band from the start point.
            center_line_options.BasePoint = input_options.Value;
            var center_line_result = doc.Editor.GetPoint(center_line_options);

            if (center_line_result.Status != PromptStatus.OK)
            {
                pl_line.Dispose();
                return null;
            }
            pl_line.AddVertexAt(1, center_line_result.Value.Convert2d(), 0, 0, 0);
            var pl = new Polyline();
            var width = GetObjectWidth();
            if (width == -1)
                return null;
            var rect = CreateRectangularOutline(pl_line, width);
            return rect;
        }

        /// <summary>
        /// Offsets the segment from vertex 0 to vertex 1 by half the width on both sides along its
        /// perpendicular n, giving vertices start+n, start−n, end−n, end+n. Example: center line
        /// (0,0) to (10,0) with width 4 gives n of length 2 across the line and a 10 by 4 rectangle
        /// with its long sides at y = 2 and y = −2. Only the first two vertices of the input are
        /// read.
        /// </summary>
        private Polyline CreateRectangularOutline(Polyline pl, double width)
        {
            Polyline rect = new Polyline();
            var dir = pl.GetPoint2dAt(0).GetVectorTo(pl.GetPoint2dAt(1)).GetNormal();
            var norm = dir.GetPerpendicularVector();
            // Scaling the unit perpendicular by width / 2 puts each long side half the width from
            // the center line, so the sides are the full width apart.
            norm = norm.MultiplyBy(width / 2);
            rect.AddVertexAt(0, pl.GetPoint2dAt(0) + norm, 0, 0, 0);
            rect.AddVertexAt(1, pl.GetPoint2dAt(0) - norm, 0, 0, 0);
            rect.AddVertexAt(2, pl.GetPoint2dAt(1) - norm, 0, 0, 0);
            rect.AddVertexAt(3, pl.GetPoint2dAt(1) + norm, 0, 0, 0);
            rect.Closed = true;
            return rect;
        }

        /// <summary>
        /// Returns -1 whenever the prompt is not OK; callers stop on -1, so that value cannot also
        /// be entered as a width.
        /// </summary>
        private double GetObjectWidth()
        {
            var width_result = Application.DocumentManager.MdiActiveDocument.Editor.GetDouble("enter width");
            if (width_result.Status != PromptStatus.OK) return -1;
            return width_result.Value;
        }

        /// <summary>
        /// Lighting uses shape and wattage but no location, so Wall and Open are cleared and
        /// disabled, the data group is enabled and Circular is the default. Re-enabling
        /// Wattage_Numeric undoes the other type handlers that disable it.
        /// </summary>
        private void rdnLighting_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnLighting.Checked)
            {
                rdnOpen.Checked = false;
                rdnWall.Checked = false;
                groupBoxLocation.Enabled = false;
                groupBoxData.Enabled = true;
                rdnWall.Enabled = false;
                rdnOpen.Enabled = false;
                rdnRectangular.Enabled = true;
                rdnCircular.Enabled = true;
                rdnCircular.Checked = true;
                Wattage_Numeric.Enabled = true;
            }
        }

        /// <summary>
        /// Does nothing; the designer subscribes it to rdnCircular, so the method must stay while
        /// that subscription does.
        /// </summary>
        private void rdnCircular_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// A diffuser uses both location and shape but no wattage. Wall and Open are relabelled for
        /// diffusers, and Open (shown as Ceiling) with Circular is the default. Without
        /// _canUseWall, Wall is cleared and disabled so only ceiling diffusers remain.
        /// </summary>
        private void rdnDefuser_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnDefuser.Checked)
            {
                groupBoxData.Enabled = true;
                rdnCircular.Enabled = true;
                rdnRectangular.Enabled = true;
                rdnWall.Enabled = true;
                rdnOpen.Enabled = true;
                // Checking Open here also runs rdnOpen_CheckedChanged, which sets Circular as
                // well, because Diffuser is already checked by now.
                rdnOpen.Checked = true;
                rdnCircular.Checked = true;

                groupBoxLocation.Enabled = true;
                rdnWall.Text = "Wall Mounted";
                rdnOpen.Text = "Ceiling";
                Wattage_Numeric.Enabled = false;

                if (!_canUseWall)
                {
                    rdnWall.Checked = false;
                    rdnOpen.Checked = true;
                    rdnWall.Enabled = false;
                }
            }
        }

        /// <summary>
        /// A fireplace needs only the location: the shape choice is cleared and the data group
        /// disabled, and Wall and Open are relabelled Recessed and Open Fire Place. Open is the
        /// default, and Wall is blocked when _canUseWall is false.
        /// </summary>
        private void rdnFirePlace_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnFirePlace.Checked)
            {
                rdnRectangular.Checked = false;
                rdnCircular.Checked = false;

                groupBoxData.Enabled = false;

                rdnWall.Enabled = true;
                rdnOpen.Enabled = true;
                rdnOpen.Checked = true;
                groupBoxLocation.Enabled = true;
                rdnWall.Text = "Recessed";
                rdnOpen.Text = "Open Fire Place";
                Wattage_Numeric.Enabled = false;

                if (!_canUseWall)
                {
                    rdnWall.Checked = false;
                    rdnOpen.Checked = true;
                    rdnWall.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Same layout as the fireplace with oven labels, though DetermineObjectType returns
        /// OVEN_WALL for either location choice. Wattage is not disabled by name here, but it sits
        /// inside the disabled data group.
        /// </summary>
        private void rdnOven_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnOven.Checked)
            {
                rdnRectangular.Checked = false;
                rdnCircular.Checked = false;
                groupBoxData.Enabled = false;

                groupBoxLocation.Enabled = true;
                rdnWall.Enabled = true;
                rdnOpen.Enabled = true;
                rdnOpen.Checked = true;
                rdnWall.Text = "Wall Oven";
                rdnOpen.Text = "Range Oven";

                if (!_canUseWall)
                {
                    rdnWall.Checked = false;
                    rdnOpen.Checked = true;
                    rdnWall.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Maps the checked type button, then its location, shape or wattage, to a single
        /// ObjectType. The type buttons are tested in a fixed order and the first checked one wins.
        /// UNDEFINED comes back when no type button is checked or a needed sub-choice is missing or
        /// out of range.
        /// </summary>
        private ObjectType DetermineObjectType()
        {
            ObjectType type = ObjectType.UNDEFINED;
            if (rdnCeilingFan.Checked)
            {
                type = ObjectType.CEILING_FAN;
            }
            else if (rdnDefuser.Checked)
            {
                // Wall is tested before the shape, matching rdnWall_CheckedChanged clearing both
                // shape buttons; with no location or shape checked the type stays UNDEFINED.
                if (rdnWall.Checked)
                {
                    type = ObjectType.DEFUSER_RECTANGULAR_WALL;
                }
                else if (rdnCircular.Checked)
                {
                    type = ObjectType.DEFUSER_CIRCULAR;
                }
                else if (rdnRectangular.Checked)
                {
                    type = ObjectType.DEFUSER_RECTANGULAR;
                }
            }
            else if (rdnFirePlace.Checked)
            {
                if (rdnWall.Checked)
                {
                    type = ObjectType.FIREPLACE_RECESSED;
                }
                else
                {
                    type = ObjectType.FIREPLACE_OPEN; //open
                }
            }
            else if (rdnLighting.Checked)
            {
                // The wattage is read from the control's text; text that does not parse shows a
                // message and returns UNDEFINED.
                if (!double.TryParse(Wattage_Numeric.Text, out double wattage))
                {
                    MessageBox.Show("Light wattage must be defined!");
                    return type;
                }
                //wattage
                if (wattage > 0 && wattage < 250)
                {
                    if (rdnCircular.Checked)
                    {
                        type = ObjectType.LOW_WATTAGE_MED_EXHAUST;
                    }
                    else
                    {
                        type = ObjectType.LOW_WATTAGE_MED_RECTANGULAR;
                    }
                }
                else if (wattage < 500)
                {
                    if (rdnCircular.Checked)
                    {
                        type = ObjectType.HIGH_WATTAGE_MED_EXHAUST;
                    }
                    else
                    {
                        type = ObjectType.HIGH_WATTAGE_MED_RECTANGULAR;
                    }
                }
                else
                {
                    MessageBox.Show("Wattage must be between 1 and 500");
                }
            }
            else if (rdnOven.Checked)
            {
                type = ObjectType.OVEN_WALL;
            }
            else if (CableTrayRadio.Checked)
            {
                type = ObjectType.CABLE_TRAY;
            }
            else if (PipeButtonRadio.Checked)
            {
                type = ObjectType.PIPE;
            }
            else if (rdn_Joist.Checked)
            {
                type = ObjectType.TEE_JOIST;
            }
            else if (rdn_truss.Checked)
            {
                type = ObjectType.TEE_TRUSS;
            }

            return type;
        }

        /// <summary>
        /// A ceiling fan needs only one point, so both option groups are cleared and disabled and
        /// the Draw button reads Select Center. Leaving the fan choice restores the button text,
        /// and the newly checked type's handler re-enables whatever that type uses.
        /// </summary>
        private void rdnCeilingFan_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnCeilingFan.Checked)
            {
                rdnWall.Checked = false;
                rdnOpen.Checked = false;
                rdnRectangular.Checked = false;
                rdnCircular.Checked = false;
                groupBoxLocation.Enabled = false;
                groupBoxData.Enabled = false;
                btnDraw.Text = "Select Center";
            }
            else btnDraw.Text = "Draw Object";
        }

        /// <summary>
        /// Lets through control keys such as Backspace, digits and a single '.'; a second '.' is
        /// refused once the control's text already holds one. Only Wattage_Numeric is hooked to it,
        /// in Load.
        /// </summary>
        private void TextBox_KeyPress(object? sender, KeyPressEventArgs e)
        {
            // Allow only numbers and one decimal point
            if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar) && e.KeyChar != '.')
            {
                e.Handled = true; // Prevent the key press
            }

            // Allow only one decimal point
            if (e.KeyChar == '.' && sender is Control control && control.Text.Contains('.'))
            {
                e.Handled = true; // Prevent the second decimal point
            }
        }

        /// <summary>
        /// Catches Escape wherever focus is, because Load turns on KeyPreview.
        /// </summary>
        private void Inputs_KeyDown(object? sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close(); // Close the form when ESC is pressed
            }
        }

        private void txtWattage_TextChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// A wall placement has no shape choice, so checking Wall clears and disables both shape
        /// buttons. Unchecking Wall re-enables them without checking either, leaving
        /// rdnOpen_CheckedChanged to pick Circular for diffusers.
        /// </summary>
        private void rdnWall_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnWall.Checked)
            {
                rdnCircular.Enabled = false;
                rdnCircular.Checked = false;
                rdnRectangular.Enabled = false;
                rdnRectangular.Checked = false;
            }
            else
            {
                rdnCircular.Enabled = true;

                rdnRectangular.Enabled = true;
            }
        }

        /// <summary>
        /// Stops a ceiling diffuser from ending up with no shape after Wall had cleared both shape
        /// buttons.
        /// </summary>
        private void rdnOpen_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnOpen.Checked && rdnDefuser.Checked)
            {
                rdnCircular.Checked = true;
            }
        }

        private void radioButton4_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Pipe, like cable tray, joist and truss, takes no shape, wattage or location, so all of
        /// these are cleared and disabled. Unchecking Pipe re-enables only the two shape buttons,
        /// and the next type's handler sets the rest.
        /// </summary>
        private void radioButton1_CheckedChanged(object sender, EventArgs e)
        {
            if (PipeButtonRadio.Checked)
            {
                rdnCircular.Enabled = false;
                rdnCircular.Checked = false;
                rdnRectangular.Enabled = false;
                rdnRectangular.Checked = false;
                Wattage_Numeric.Enabled = false;
                rdnWall.Checked = false;
                rdnWall.Enabled = false;
                rdnOpen.Enabled = false;
                rdnOpen.Checked = false;
            }
            else
            {
                rdnCircular.Enabled = true;
                rdnRectangular.Enabled = true;
            }
        }

        /// <summary>
        /// Does nothing; the designer subscribes it to the Object group box's Enter event, so the
        /// method must stay while that subscription does.
        /// </summary>
        private void groupBox1_Enter(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Empty; the designer hooks it to ElevationLabel's Click.
        /// </summary>
        private void label2_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Empty; the designer hooks it to ThicknessLabel's Click.
        /// </summary>
        private void thicknessLabel_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Same resets as the pipe handler, applied when Cable Tray is chosen or left.
        /// </summary>
        private void CableTrayRadio_CheckedChanged(object sender, EventArgs e)
        {
            if (CableTrayRadio.Checked)
            {
                rdnCircular.Enabled = false;
                rdnCircular.Checked = false;
                rdnRectangular.Enabled = false;
                rdnRectangular.Checked = false;
                Wattage_Numeric.Enabled = false;
                rdnWall.Checked = false;
                rdnWall.Enabled = false;
                rdnOpen.Enabled = false;
                rdnOpen.Checked = false;
            }
            else
            {
                rdnCircular.Enabled = true;
                rdnRectangular.Enabled = true;
            }
        }

        /// <summary>
        /// Same resets as the pipe handler, applied when Joist is chosen or left.
        /// </summary>
        private void rdn_Joist_CheckedChanged(object sender, EventArgs e)
        {
            if (rdn_Joist.Checked)
            {
                rdnCircular.Enabled = false;
                rdnCircular.Checked = false;
                rdnRectangular.Enabled = false;
                rdnRectangular.Checked = false;
                Wattage_Numeric.Enabled = false;
                rdnWall.Checked = false;
                rdnWall.Enabled = false;
                rdnOpen.Enabled = false;
                rdnOpen.Checked = false;
            }
            else
            {
                rdnCircular.Enabled = true;
                rdnRectangular.Enabled = true;
            }
        }

        /// <summary>
        /// Same resets as the pipe handler, applied when Truss is chosen or left.
        /// </summary>
        private void rdn_truss_CheckedChanged(object sender, EventArgs e)
        {
            if (rdn_truss.Checked)
            {
                rdnCircular.Enabled = false;
                rdnCircular.Checked = false;
                rdnRectangular.Enabled = false;
                rdnRectangular.Checked = false;
                Wattage_Numeric.Enabled = false;
                rdnWall.Checked = false;
                rdnWall.Enabled = false;
                rdnOpen.Enabled = false;
                rdnOpen.Checked = false;
            }
            else
            {
                rdnCircular.Enabled = true;
                rdnRectangular.Enabled = true;
            }
        }

        /// <summary>
        /// Empty; the designer hooks it to the thickness unit label's Click.
        /// </summary>
        private void label2_Click_1(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Empty; the designer hooks it to the elevation unit label's Click.
        /// </summary>
        private void label1_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Does nothing; the designer subscribes it to rdnRectangular, and the shape choice is only
        /// read later by DetermineObjectType.
        /// </summary>
        private void rdnRectangular_CheckedChanged(object sender, EventArgs e)
        {

        }
    }
}
