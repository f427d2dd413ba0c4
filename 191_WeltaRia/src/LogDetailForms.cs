// The two detail windows the server log viewers open: HashCodeLog's "Diff XML" (the saved XML of two hash code audit
// records of a line, compared line by line) and RemotingFunctionLogViewer's detail of one logged name/value pair.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    /// <summary>
    /// Shows how the XML saved with one hash code audit record differs from that of another: lines only in the first
    /// start with "- " (red), lines only in the second with "+ " (green), common lines with two spaces.
    /// </summary>
    public class HashCodeDiff : Form
    {
        private readonly RichTextBox rtbDiff = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, WordWrap = false, Font = new Font(FontFamily.GenericMonospace, 9f) };

        public HashCodeDiff(Icon icon, clsApplicationObject AppObject, int firstID, int secondID)
        {
            Icon = icon;
            Text = "Hash Code XML " + firstID + " / " + secondID;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(800, 600);
            Controls.Add(rtbDiff);
            foreach (string line in DiffLines(AppObject.RemoteDataAccessSQL.GetLineItemMasterHashCodeXML(firstID), AppObject.RemoteDataAccessSQL.GetLineItemMasterHashCodeXML(secondID)))
            {
                rtbDiff.SelectionColor = line.StartsWith("- ") ? Color.Red : line.StartsWith("+ ") ? Color.Green : Color.Black;
                rtbDiff.AppendText(line + Environment.NewLine);
            }
        }

        /// <summary>
        /// Line diff of two texts (longest common subsequence of the lines between their common head and tail; a
        /// middle part longer than 2000 lines on either side is shown as removed and added whole).
        /// </summary>
        public static List<string> DiffLines(string first, string second)
        {
            string[] a = (first ?? "").Replace("\r\n", "\n").Split('\n');
            string[] b = (second ?? "").Replace("\r\n", "\n").Split('\n');
            int head = 0, tail = 0;
            while (head < a.Length && head < b.Length && a[head] == b[head]) head++;
            while (tail < a.Length - head && tail < b.Length - head && a[a.Length - 1 - tail] == b[b.Length - 1 - tail]) tail++;
            int n = a.Length - head - tail, m = b.Length - head - tail;
            List<string> result = new List<string>();
            for (int i = 0; i < head; i++) result.Add("  " + a[i]);
            if (n > 2000 || m > 2000)
            {
                for (int i = 0; i < n; i++) result.Add("- " + a[head + i]);
                for (int j = 0; j < m; j++) result.Add("+ " + b[head + j]);
            }
            else
            {
                int[,] lcs = new int[n + 1, m + 1];
                for (int i = n - 1; i >= 0; i--)
                    for (int j = m - 1; j >= 0; j--)
                        lcs[i, j] = a[head + i] == b[head + j] ? lcs[i + 1, j + 1] + 1 : Math.Max(lcs[i + 1, j], lcs[i, j + 1]);
                int x = 0, y = 0;
                while (x < n || y < m)
                {
                    if (x < n && y < m && a[head + x] == b[head + y]) { result.Add("  " + a[head + x]); x++; y++; }
                    else if (x < n && (y == m || lcs[x + 1, y] >= lcs[x, y + 1])) { result.Add("- " + a[head + x]); x++; }
                    else { result.Add("+ " + b[head + y]); y++; }
                }
            }
            for (int i = a.Length - tail; i < a.Length; i++) result.Add("  " + a[i]);
            return result;
        }
    }

    /// <summary>
    /// Shows the name and the whole value of one name/value pair of a logged remoting message.
    /// </summary>
    public class RemotingAuditFunctionDetail : Form
    {
        public RemotingAuditFunctionDetail(Icon icon, string name, string value)
        {
            Icon = icon;
            Text = name;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(600, 400);
            TextBox txtValue = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Text = value };
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            Controls.Add(txtValue);
            Controls.Add(btnClose);
            CancelButton = btnClose;
        }
    }
}
