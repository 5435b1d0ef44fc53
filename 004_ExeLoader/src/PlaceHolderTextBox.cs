using System.Drawing;
using System.Windows.Forms;

namespace ExeLoader;

/// <summary>
/// A text box that shows PlaceHolderText in grey while it is empty and not being typed in. The hint is
/// held in Text itself, so a TextChanged handler sees it (the occupancy search leaves the list as it is).
/// </summary>
public class PlaceHolderTextBox : TextBox
{
    private string _placeHolderText = "";
    private bool _showsPlaceHolder;
    public string PlaceHolderText
    {
        get => _placeHolderText;
        set
        {
            _placeHolderText = value;
            if (Text == "" || _showsPlaceHolder)
                ShowPlaceHolder();
        }
    }
    private void ShowPlaceHolder()
    {
        _showsPlaceHolder = true;
        ForeColor = Color.Gray;
        Text = _placeHolderText;
    }
    protected override void OnTextChanged(EventArgs e)
    {
        if (Text != _placeHolderText)
        {
            _showsPlaceHolder = false;
            ForeColor = SystemColors.WindowText;
        }
        base.OnTextChanged(e);
    }
    protected override void OnEnter(EventArgs e)
    {
        if (_showsPlaceHolder)
            Text = "";
        base.OnEnter(e);
    }
    protected override void OnLeave(EventArgs e)
    {
        base.OnLeave(e);
        if (Text == "")
            ShowPlaceHolder();
    }
}
