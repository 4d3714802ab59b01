/*
 * Static helpers that give a WinForms DataGridView passed in by the caller a fixed look, covering
 * colours, fonts, selection behaviour, sizing and header style. Each method changes the grid's
 * properties in place and returns nothing. No method shares state with another, so whichever runs
 * last decides each property it touches. Most variants end by setting the last column present at
 * call time to Fill, so they should run after the grid's columns exist, for example after its data
 * source is bound; columns added later keep the grid-wide sizing.
 */
using System.Windows.Forms;
using System.Drawing;

namespace FAS
{
    /// <summary>
    /// Has only static methods, so callers use it as DGVClass.Method(grid) without creating an
    /// instance.
    /// </summary>
    class DGVClass
    {
        /// <summary>
        /// Plain style with full-row selection, a highlight colour for selected rows, alternating
        /// row backgrounds, a bold header font, no row headers, fixed single-line rows and a last
        /// column that fills the remaining width.
        /// </summary>
        public static void DGVFormat(DataGridView dgv)
        {
            // Buat pilih 1 row
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            // When a property is assigned twice in a row, as SelectionForeColor here and
            // AutoSizeColumnsMode below, only the second value stays, so selected text is Tomato
            // and columns size to DisplayedCells.
            dgv.DefaultCellStyle.SelectionBackColor = Color.LemonChiffon;
            // AlternatingRowsDefaultCellStyle applies to rows at odd indexes (1, 3, ...) and
            // RowsDefaultCellStyle to the others, which gives the striped look.
            dgv.AlternatingRowsDefaultCellStyle.BackColor = Color.White;
            dgv.DefaultCellStyle.SelectionForeColor = Color.Black;
            dgv.DefaultCellStyle.SelectionForeColor = Color.Tomato;
            dgv.RowsDefaultCellStyle.BackColor = Color.WhiteSmoke;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            // Rows are not auto-sized, the user cannot resize them and text does not wrap, so each
            // row keeps the RowTemplate height and long text is cut off instead of wrapping.
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
            // Biar kolom terakhir di auto
            int no = dgv.Columns.Count - 1;
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                if (no == i)
                {
                    // A column's own AutoSizeMode overrides the grid-wide DisplayedCells mode.
                    // Fill stretches this column over the width the other columns leave, so no
                    // empty area shows on the right.
                    dgv.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

            }
        }
        /// <summary>
        /// Lighter variant with the same stripes, wrapping and row rules as DGVFormat and a
        /// 12-point header font. It leaves SelectionMode and the selection colours unchanged and
        /// sets no column to Fill.
        /// </summary>
        public static void DGVFormatReading(DataGridView dgv)
        {
            dgv.AlternatingRowsDefaultCellStyle.BackColor = Color.White;
            dgv.RowsDefaultCellStyle.BackColor = Color.WhiteSmoke;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 12, FontStyle.Bold);
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
        }
        /// <summary>
        /// Blue-toned variant that uses hex colours parsed by ColorTranslator, a separate cell
        /// font, 30-pixel rows, horizontal-only cell lines and a fixed 25-pixel header.
        /// </summary>
        public static void DGVFormatParpul(DataGridView dgv)
        {
            dgv.BackgroundColor = Color.White;
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgv.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#94B1C6");
            dgv.AlternatingRowsDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#BFE4FF");
            // Set on RowsDefaultCellStyle rather than DefaultCellStyle, so it takes precedence for
            // the cells of data rows.
            dgv.RowsDefaultCellStyle.SelectionForeColor = Color.Black;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.DefaultCellStyle.Font = new Font("Calibri Body", 12, FontStyle.Regular);
            dgv.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#0070C0");
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White;
            dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            // RowTemplate only shapes rows created after this call; rows already in the grid keep
            // their height.
            dgv.RowTemplate.Height = 30;
            dgv.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal;
            // Locks the header height so users cannot drag it, and the ColumnHeadersHeight set
            // below stays as given.
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv.ColumnHeadersHeight = 25;
            dgv.GridColor = ColorTranslator.FromHtml("#40AEFF");
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            // Without this, the header is drawn with the system visual style and the header
            // BackColor and ForeColor set above are not shown.
            dgv.EnableHeadersVisualStyles = false;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
            // Biar kolom terakhir di auto
            int no = dgv.Columns.Count - 1;
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                if (no == i)
                {
                    // Same last-column Fill as in DGVFormat, based on the column count at the time
                    // of the call.
                    dgv.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

            }
        }
        /// <summary>
        /// Sets every property to the same value as DGVFormatParpul, SingleHorizontal cell borders
        /// included, and ends with the same last-column Fill, so both methods produce the same
        /// grid.
        /// </summary>
        public static void DGVFormatParpulWithoutCellBoder(DataGridView dgv)
        {
            dgv.BackgroundColor = Color.White;
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgv.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#94B1C6");
            dgv.AlternatingRowsDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#BFE4FF");
            dgv.RowsDefaultCellStyle.SelectionForeColor = Color.Black;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.DefaultCellStyle.Font = new Font("Calibri Body", 12, FontStyle.Regular);
            dgv.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#0070C0");
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White;
            dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.RowTemplate.Height = 30;
            dgv.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal;
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv.ColumnHeadersHeight = 25;
            dgv.GridColor = ColorTranslator.FromHtml("#40AEFF");
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
            // Biar kolom terakhir di auto
            int no = dgv.Columns.Count - 1;
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                if (no == i)
                {
                    dgv.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

            }
        }
        /// <summary>
        /// Purple-toned variant with single-row selection, white rows, 30-pixel rows and a taller
        /// 40-pixel header. It sets no alternating row colour, so one set earlier on the grid
        /// stays, and unlike the other purple variants it leaves every column on DisplayedCells
        /// sizing.
        /// </summary>
        public static void DGVFormatForDashboard(DataGridView dgv)
        {
            dgv.BackgroundColor = Color.White;
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            // With MultiSelect off, mouse and keyboard selection leave at most one row selected.
            dgv.MultiSelect = false;
            dgv.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#AF9BDE");
            dgv.DefaultCellStyle.SelectionForeColor = Color.Black;
            // Of the two assignments, only White remains for selected text.
            dgv.DefaultCellStyle.SelectionForeColor = Color.White;
            dgv.RowsDefaultCellStyle.BackColor = Color.White;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#6843C1");
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White;
            dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.RowTemplate.Height = 30;
            dgv.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal;
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv.ColumnHeadersHeight = 40;
            dgv.GridColor = ColorTranslator.FromHtml("#BFBFBF");
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
        }
        /// <summary>
        /// Uses the dashboard palette plus grey stripes and a last-column Fill, but sets neither
        /// RowTemplate.Height nor ColumnHeadersHeight. Rows and header keep their current heights,
        /// and the header is now locked against resizing.
        /// </summary>
        public static void DGVFormatParpulSmalHeder(DataGridView dgv)
        {
            dgv.BackgroundColor = Color.White;
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgv.MultiSelect = false;
            dgv.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#AF9BDE");
            dgv.AlternatingRowsDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#E2E2E2");
            dgv.DefaultCellStyle.SelectionForeColor = Color.Black;
            dgv.DefaultCellStyle.SelectionForeColor = Color.White;
            dgv.RowsDefaultCellStyle.BackColor = Color.White;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#6843C1");
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White;
            dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal;
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv.GridColor = ColorTranslator.FromHtml("#BFBFBF");
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
            // Biar kolom terakhir di auto
            int no = dgv.Columns.Count - 1;
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                if (no == i)
                {
                    dgv.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

            }
        }
        /// <summary>
        /// Same palette and stripes as DGVFormatParpulSmalHeder, but it does not set SelectionMode,
        /// CellBorderStyle or ColumnHeadersBorderStyle, so the grid keeps its current values for
        /// those.
        /// </summary>
        public static void DGVFormatParpulInvoice(DataGridView dgv)
        {
            dgv.BackgroundColor = Color.White;
            // MultiSelect only limits how many cells or rows can be selected; whether a click
            // picks a whole row depends on the SelectionMode the grid already has.
            dgv.MultiSelect = false;
            dgv.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#AF9BDE");
            dgv.AlternatingRowsDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#E2E2E2");
            dgv.DefaultCellStyle.SelectionForeColor = Color.Black;
            dgv.DefaultCellStyle.SelectionForeColor = Color.White;
            dgv.RowsDefaultCellStyle.BackColor = Color.White;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#6843C1");
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv.GridColor = ColorTranslator.FromHtml("#BFBFBF");
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
            // Biar kolom terakhir di auto
            int no = dgv.Columns.Count - 1;
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                if (no == i)
                {
                    dgv.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

            }
        }
        /// <summary>
        /// Like DGVFormatParpulInvoice, except that rows created afterwards are 60 pixels high,
        /// twice the height used by the Parpul and dashboard variants.
        /// </summary>
        public static void DGVFormatParpulRequisition(DataGridView dgv)
        {
            dgv.BackgroundColor = Color.White;
            dgv.MultiSelect = false;
            dgv.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#AF9BDE");
            dgv.AlternatingRowsDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#E2E2E2");
            dgv.DefaultCellStyle.SelectionForeColor = Color.Black;
            dgv.DefaultCellStyle.SelectionForeColor = Color.White;
            dgv.RowsDefaultCellStyle.BackColor = Color.White;
            dgv.ColumnHeadersDefaultCellStyle.Font = new Font("Calibri Light", 11, FontStyle.Bold);
            dgv.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#6843C1");
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
            dgv.RowTemplate.Height = 60;
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv.GridColor = ColorTranslator.FromHtml("#BFBFBF");
            dgv.RowHeadersVisible = false;
            dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            dgv.EnableHeadersVisualStyles = false;
            // With auto-sizing off, wrapping off and row resizing off, the 60-pixel template
            // height is the height every new row keeps.
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.AllowUserToResizeRows = false;
            // Biar kolom terakhir di auto
            int no = dgv.Columns.Count - 1;
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                if (no == i)
                {
                    dgv.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

            }
        }
    }
}
