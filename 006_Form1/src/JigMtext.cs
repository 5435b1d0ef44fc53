/*
 * Lets the user place an MText by dragging it. The constructor stores the given text and starts
 * Editor.Drag at once, returning only after a pick or a cancel. While the drag runs, Sampler
 * stores each acquired point in Position, or null on cancel, and WorldDraw moves the text to that
 * point and draws it.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;

namespace Form1;

public class JigMtext : DrawJig
{
    public Point3d? Position;

    private Document _doc = Application.DocumentManager.MdiActiveDocument;

    private MText _mtext = new MText();

    public JigMtext(MText text)
    {
        // Only the reference is stored, so the caller's own MText is the one that gets moved.
        _mtext = text;
        Move();
    }

    protected override SamplerStatus Sampler(JigPrompts prompts)
    {
        JigPromptPointOptions options = new JigPromptPointOptions("Select insertion point");
        var xx = prompts.AcquirePoint(options);

        if (xx.Status == PromptStatus.Cancel)
        {
            Position = null;
            return SamplerStatus.Cancel;
        }
        Position = xx.Value;
        return SamplerStatus.OK;
    }

    public void Move()
    {
        _doc.Editor.Drag(this);
    }

    protected override bool WorldDraw(WorldDraw draw)
    {
        _mtext.Location = Position.Value;
        draw.Geometry.Draw(_mtext);
        return true;
    }
}
