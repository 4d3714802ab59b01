/*
 * Builds a small window holding one CallaraCombobox with three preset items and the first one
 * selected, then runs it as the main form, closing it after a given number of seconds when one is
 * passed.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using FAS.WinForms;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        var form = new Form { Text = "CallaraCombobox example", ClientSize = new Size(320, 120) };
        var combo = new CallaraCombobox
        {
            Location = new Point(20, 20),
            Width = 200,
            DropDownStyle = ComboBoxStyle.DropDownList,
            BorderColor = Color.Red
        };
        combo.Items.AddRange(new object[] { "Cash", "Bank", "Journal" });
        combo.SelectedIndex = 0;
        form.Controls.Add(combo);

        // Close after N seconds when a number is given (for unattended runs).
        int seconds;
        if (args.Length > 0 && int.TryParse(args[0], out seconds))
        {
            // Interval is in milliseconds, so an argument of 5 gives 5000.
            var timer = new Timer { Interval = seconds * 1000 };
            timer.Tick += (s, e) => { timer.Stop(); form.Close(); };
            timer.Start();
        }
        // Blocks until the form is closed.
        Application.Run(form);
    }
}
