// Stand-in for AutoCAD: acad.exe drives the plug-in's real WinForms dialogs from its command input.
// While a modal form is open, each `DIALOG <control> <value>` line sets a control, `DIALOG click <control>`
// clicks it through its own handlers, `DIALOG key <Keys>` presses a key on the form; a line without DIALOG
// closes the form (as Cancel) and goes on to the command. Message boxes print their text and take
// `DIALOG click <button text>`, or their first button. A file dialog (Open/Save) takes `DIALOG file <name>`:
// the name is typed as its file name (relative to the folder it shows) and its Open/Save button pressed.
// A checked list or a tree takes an item's text to select and tick it (`!text` unticks it).
// `DIALOG show <control>` prints what a control shows (a grid's header and rows, one line each, cells
// between " | ").
using System.Reflection;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Host;

internal static class Dialogs
{
    private static bool started;
    internal static void Start()
    {
        if (started) return;
        started = true;
        System.Windows.Forms.Application.Idle += (_, _) => Step();
    }
    internal static DialogResult ShowModal(Form form) => form.ShowDialog();
    internal static void ShowModeless(Form form) { form.Show(); Pump(); }
    internal static void Pump() { for (int i = 0; i < 5; i++) System.Windows.Forms.Application.DoEvents(); }

    /// <summary>The modal form that is waiting for input, if any.</summary>
    private static Form TopModal() => System.Windows.Forms.Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !f.IsDisposed);
    private static Form TopForm() => System.Windows.Forms.Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && !f.IsDisposed);

    private static bool stepping;
    /// <summary>Feeds the open modal form one line of input, then asks for another turn of the loop.</summary>
    private static void Step()
    {
        var form = TopModal();
        if (form == null || stepping || form.DialogResult != DialogResult.None || !IsMessageBox(form) && Closing()) return;
        if (!fed.Contains(form)) fed.Add(form);
        stepping = true;
        try
        {
            if (IsMessageBox(form)) { AnswerMessageBox(form); return; }
            var line = Session.NextLine();
            if (line != null && line.StartsWith("DIALOG file ", StringComparison.OrdinalIgnoreCase) && form.AcceptButton is Button accept
                && form.Controls.OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown) is ComboBox fileName)
            {
                Session.Out.WriteLine(line);
                fileName.Text = line.Substring("DIALOG file ".Length).Trim();
                stepping = false;
                accept.PerformClick();
            }
            else if (line != null && line.StartsWith("DIALOG ", StringComparison.OrdinalIgnoreCase))
            {
                stepping = false;
                Apply(line);
            }
            else
            {
                if (line != null) Session.PushBack(line);
                Session.Out.WriteLine($"(dialog {form.Name} closed by the input)");
                form.DialogResult = DialogResult.Cancel;
                form.Close();
            }
        }
        finally
        {
            stepping = false;
            if (TopModal() is Form next && !next.IsDisposed && next.IsHandleCreated) next.BeginInvoke(new Action(() => { }));
        }
    }

    /// <summary>The modal forms fed so far whose ShowDialog has not returned (it destroys the form's handle).</summary>
    private static readonly List<Form> fed = [];
    /// <summary>True while a fed form is closed (hidden, or its result set) but its ShowDialog has not returned (a dialog
    /// opened from another one): the form under it waits, or the input it would take keeps the closed one's loop from ending.
    /// A message box is answered all the same: it is the innermost, opened while its form is hidden.</summary>
    private static bool Closing()
    {
        fed.RemoveAll(f => f.IsDisposed || !f.IsHandleCreated);
        return fed.Any(f => !f.Visible || f.DialogResult != DialogResult.None);
    }
    private static bool IsMessageBox(Form f) => f.GetType().Name.Contains("MessageBox");
    private static void AnswerMessageBox(Form box)
    {
        var text = box.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(f => f.FieldType == typeof(string))
            .Select(f => f.GetValue(box) as string).FirstOrDefault(s => !string.IsNullOrEmpty(s) && s != box.Text);
        Session.Out.WriteLine($"[MessageBox] {box.Text}: {text}");
        var buttons = All(box).OfType<Button>().ToList();
        var line = Session.NextLine();
        Button chosen = null;
        if (line != null && line.StartsWith("DIALOG click ", StringComparison.OrdinalIgnoreCase))
        {
            var name = line.Substring("DIALOG click ".Length).Trim();
            chosen = buttons.FirstOrDefault(b => string.Equals(b.Text.Replace("&", ""), name, StringComparison.OrdinalIgnoreCase));
        }
        else if (line != null) Session.PushBack(line);
        chosen ??= box.AcceptButton as Button ?? buttons.FirstOrDefault();
        Session.Out.WriteLine($"[MessageBox] {chosen?.Text.Replace("&", "")}");
        if (chosen != null) Invoke(chosen, "OnClick", EventArgs.Empty);
        if (box.DialogResult == DialogResult.None) box.DialogResult = chosen?.DialogResult is DialogResult r and not DialogResult.None ? r : DialogResult.OK;
    }

    private static IEnumerable<Control> All(Control c)
    {
        foreach (Control child in c.Controls)
        {
            yield return child;
            foreach (var d in All(child)) yield return d;
        }
    }
    private static void Invoke(object target, string method, params object[] args) =>
        target.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, args.Select(a => a.GetType()).ToArray(), null)?.Invoke(target, args);

    /// <summary>Carries out one DIALOG line on the open forms (the newest that has the named control).</summary>
    internal static void Apply(string line)
    {
        var rest = line.Substring("DIALOG ".Length).Trim();
        int sp = rest.IndexOf(' ');
        string first = sp < 0 ? rest : rest.Substring(0, sp), value = sp < 0 ? "" : rest.Substring(sp + 1);
        Session.Out.WriteLine(line);
        var forms = System.Windows.Forms.Application.OpenForms.Cast<Form>().Where(f => f.Visible && !f.IsDisposed).Reverse().ToList();
        if (forms.Count == 0) { Session.Out.WriteLine("(no dialog is open)"); return; }
        if (first.Equals("key", StringComparison.OrdinalIgnoreCase))
        {
            var key = (Keys)Enum.Parse(typeof(Keys), value, true);
            Invoke(forms[0], "OnKeyDown", new KeyEventArgs(key));
            if (key == Keys.Escape && forms[0].CancelButton is IButtonControl cancel) cancel.PerformClick();
            if (key == Keys.Enter && forms[0].AcceptButton is IButtonControl accept) accept.PerformClick();
            Pump();
            return;
        }
        if (first.Equals("close", StringComparison.OrdinalIgnoreCase)) { forms[0].Close(); Pump(); return; }
        bool click = first.Equals("click", StringComparison.OrdinalIgnoreCase), show = first.Equals("show", StringComparison.OrdinalIgnoreCase);
        string name = click || show ? value.Trim() : first;
        Control control = null; ToolStripItem item = null;
        foreach (var f in forms)
        {
            control = f.Controls.Find(name, true).FirstOrDefault();
            if (control != null) break;
            item = All(f).OfType<ToolStrip>().SelectMany(t => t.Items.Find(name, true)).FirstOrDefault();
            if (item != null) break;
        }
        if (item != null) { item.PerformClick(); Pump(); return; }
        if (control == null) { Session.Out.WriteLine($"(no control named {name})"); return; }
        if (show) { Session.Out.WriteLine(control is DataGridView grid ? Shown(grid) : control.Text); return; }
        if (!control.Enabled) { Session.Out.WriteLine($"(control {name} is disabled)"); return; }
        if (click) Invoke(control, "OnClick", EventArgs.Empty);
        else Set(control, value);
        Pump();
    }

    private static string Shown(DataGridView grid) => string.Join("\n", grid.Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
        .Select(r => r.Cells.Cast<DataGridViewCell>().Select(c => Convert.ToString(c.FormattedValue)))
        .Prepend(grid.Columns.Cast<DataGridViewColumn>().Select(c => c.HeaderText)).Select(cells => string.Join(" | ", cells)));

    private static void Set(Control c, string value)
    {
        switch (c)
        {
            case CheckBox cb: cb.Checked = Bool(value); break;
            case RadioButton rb: rb.Checked = value == "" || Bool(value); break;
            case NumericUpDown n: n.Value = Math.Max(n.Minimum, Math.Min(n.Maximum, decimal.Parse(value, System.Globalization.CultureInfo.InvariantCulture))); break;
            case CheckedListBox clb:
                {
                    bool on = !value.StartsWith("!"); var text = on ? value : value.Substring(1);
                    int i = Index(clb.Items, text);
                    if (i < 0) { Session.Out.WriteLine($"(no item {text})"); break; }
                    clb.SelectedIndex = i; clb.SetItemChecked(i, on);
                    break;
                }
            case TreeView tree:
                {
                    bool on = !value.StartsWith("!"); var text = on ? value : value.Substring(1);
                    var node = Nodes(tree.Nodes).FirstOrDefault(n => n.Text == text);
                    if (node == null) { Session.Out.WriteLine($"(no node {text})"); break; }
                    tree.SelectedNode = node; node.Checked = on;
                    break;
                }
            case ListBox lb: { int i = Index(lb.Items, value); if (i >= 0) lb.SelectedIndex = i; else Session.Out.WriteLine($"(no item {value})"); break; }
            case ListView lv: { var it = lv.Items.Cast<ListViewItem>().FirstOrDefault(x => string.Equals(x.Text, value, StringComparison.OrdinalIgnoreCase)); if (it != null) it.Selected = true; else Session.Out.WriteLine($"(no item {value})"); break; }
            case ComboBox combo:
                {
                    int i = Index(combo.Items, value);
                    if (i >= 0) combo.SelectedIndex = i;
                    else if (combo.DropDownStyle != ComboBoxStyle.DropDownList) combo.Text = value;
                    else Session.Out.WriteLine($"(no item {value})");
                    break;
                }
            case TabControl tabs: { var page = tabs.TabPages.Cast<TabPage>().FirstOrDefault(p => p.Name == value || p.Text == value); if (page != null) tabs.SelectedTab = page; break; }
            case TrackBar t: t.Value = int.Parse(value); break;
            case DateTimePicker d: d.Value = DateTime.Parse(value, System.Globalization.CultureInfo.InvariantCulture); break;
            default: c.Text = value; break;
        }
    }
    private static IEnumerable<TreeNode> Nodes(TreeNodeCollection nodes) => nodes.Cast<TreeNode>().SelectMany(n => Nodes(n.Nodes).Prepend(n));
    private static bool Bool(string v) => v.Trim().ToLowerInvariant() is "1" or "true" or "yes" or "on" or "checked";
    private static int Index(System.Collections.IList items, string text)
    {
        for (int i = 0; i < items.Count; i++) if (string.Equals(Convert.ToString(items[i]), text, StringComparison.OrdinalIgnoreCase)) return i;
        return -1;
    }
}
