// Stand-in for the Janus.Windows.GridEX type GridEXPrintDocument; it is not it.
// Prints the grid's shown rows as a plain table of the root table's visible columns.
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;

namespace Janus.Windows.GridEX;

public class GridEXPrintDocument : PrintDocument
{
    private GridEXRow[] rows;
    private int next;

    public GridEX GridEX { get; set; }
    /// <summary>
    /// This stub stores PrintCellBackground but never reads it; in Janus it chooses whether cell
    /// background colours are printed.
    /// </summary>
    public bool PrintCellBackground { get; set; }

    protected override void OnBeginPrint(PrintEventArgs e)
    {
        base.OnBeginPrint(e);
        rows = GridEX != null ? GridEX.GetRows() : new GridEXRow[0];
        next = 0;
    }

    /// <summary>
    /// Each page here gets only plain black captions and cell text, with no grid lines, colours or
    /// format conditions.
    /// </summary>
    protected override void OnPrintPage(PrintPageEventArgs e)
    {
        base.OnPrintPage(e);
        if (GridEX == null) { e.HasMorePages = false; return; }
        var cols = GridEX.RootTable.Columns.VisibleInOrder();
        Rectangle m = e.MarginBounds;
        Font font = GridEX.Font;
        float lh = font.GetHeight(e.Graphics) + 4, y = m.Top;
        float total = Math.Max(1, cols.Sum(c => c.Width > 0 ? c.Width : 100));
        float[] w = cols.Select(c => (c.Width > 0 ? c.Width : 100) * m.Width / total).ToArray();
        using (var bold = new Font(font, FontStyle.Bold))
        {
            float x = m.Left;
            for (int i = 0; i < cols.Count; i++) { DrawCell(e.Graphics, cols[i].Caption, bold, x, y, w[i], lh); x += w[i]; }
            y += lh;
            e.Graphics.DrawLine(Pens.Black, m.Left, y, m.Right, y);
            while (next < rows.Length && y + lh <= m.Bottom)
            {
                GridEXRow r = rows[next++];
                x = m.Left + r.Level * 12;
                if (r.RowType == RowType.GroupHeader) DrawCell(e.Graphics, r.GroupText, bold, x, y, m.Right - x, lh);
                else
                {
                    var rc = r.Table.Columns.VisibleInOrder();
                    for (int i = 0; i < rc.Count && i < w.Length; i++)
                    {
                        string text = r.RowType == RowType.TableHeader ? rc[i].Caption : r.Cells[rc[i].Key].Text;
                        DrawCell(e.Graphics, text, r.RowType == RowType.TableHeader ? bold : font, x, y, w[i], lh);
                        x += w[i];
                    }
                }
                y += lh;
            }
        }
        e.HasMorePages = next < rows.Length;
    }

    private static void DrawCell(Graphics g, string text, Font f, float x, float y, float w, float h)
    {
        using (var sf = new StringFormat { Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap })
            g.DrawString(text ?? "", f, Brushes.Black, new RectangleF(x + 2, y + 2, Math.Max(0, w - 4), h), sf);
    }
}
