/*
 * Plain holder for one Excel row: two texts, a length and a row number.
 */
namespace InsertNodeNumbering;

public class FormInput(){
    public string Col1 { get; set; }
    public string Col2 { get; set; }
    public double Col3 { get; set; }
    public int RowIndex { get; set; }
}
