// FormManageLanguages, opened by GeneralControl's "Manage languages" button. It shows the languages the server
// offers and the ones installed on this machine (the local Localizations table); the user moves languages between
// the two lists. OK stores the installed list (LocalDataAccess.UpdateInstalledLanguages) and leaves it in the list
// the caller passed, which the caller then shows in its language dropdown. The invariant culture (the "Default"
// entry) stays installed and is not listed.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationPrefs
{
    /// <summary>
    /// Keeps the lists passed to Initialize and edits them through two sorted list boxes.
    /// Initialize must run before the form is shown, because OK writes through the stored
    /// application object and the stored installed list.
    /// </summary>
    public class FormManageLanguages : Form
    {
        private clsApplicationObject m_oAppObject;
        private List<FENMEROCultureInfo> m_alAvailableLanguages;
        /// <summary>
        /// This is the caller's own list, not a copy, so the Clear and AddRange in OK change what
        /// the caller sees.
        /// </summary>
        private List<FENMEROCultureInfo> m_alInstalledLanguages;
        private readonly ListBox listAvailable;
        private readonly ListBox listInstalled;

        public FormManageLanguages(Icon appIcon)
        {
            Icon = appIcon;
            Text = "Manage Languages";
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            ClientSize = new Size(470, 300);

            // Sorted boxes order their items by LanguageItem.ToString, the native name.
            // MultiExtended lets the user pick several items with Shift or Ctrl and move them in
            // one click.
            listAvailable = new ListBox { Location = new Point(10, 28), Size = new Size(180, 220), SelectionMode = SelectionMode.MultiExtended, Sorted = true };
            listInstalled = new ListBox { Location = new Point(280, 28), Size = new Size(180, 220), SelectionMode = SelectionMode.MultiExtended, Sorted = true };
            Button buttonAdd = new Button { Text = "Add >", Location = new Point(197, 90), Size = new Size(76, 24) };
            Button buttonRemove = new Button { Text = "< Remove", Location = new Point(197, 124), Size = new Size(76, 24) };
            Button buttonOK = new Button { Text = "OK", Location = new Point(304, 264), Size = new Size(75, 24) };
            // Cancel only closes the dialog. The store and the caller's installed list are left
            // unchanged.
            Button buttonCancel = new Button { Text = "Cancel", Location = new Point(385, 264), Size = new Size(75, 24), DialogResult = DialogResult.Cancel };
            buttonAdd.Click += delegate { MoveSelected(listAvailable, listInstalled); };
            buttonRemove.Click += delegate { MoveSelected(listInstalled, listAvailable); };
            buttonOK.Click += new EventHandler(buttonOK_Click);
            Controls.Add(new Label { Text = "Available", Location = new Point(10, 8), AutoSize = true });
            Controls.Add(new Label { Text = "Installed", Location = new Point(280, 8), AutoSize = true });
            Controls.AddRange(new Control[] { listAvailable, listInstalled, buttonAdd, buttonRemove, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        public void Initialize(clsApplicationObject appObject, List<FENMEROCultureInfo> availableLanguages, List<FENMEROCultureInfo> installedLanguages)
        {
            m_oAppObject = appObject;
            // A null available list becomes empty, but the installed list is used as given, so a
            // null one would throw in the loop below.
            m_alAvailableLanguages = availableLanguages ?? new List<FENMEROCultureInfo>();
            m_alInstalledLanguages = installedLanguages;

            listAvailable.Items.Clear();
            listInstalled.Items.Clear();
            foreach (FENMEROCultureInfo culture in m_alInstalledLanguages)
            {
                if (culture.LCID != CultureInfo.InvariantCulture.LCID)
                    listInstalled.Items.Add(new LanguageItem(culture));
            }
            foreach (FENMEROCultureInfo culture in m_alAvailableLanguages)
            {
                // A language already installed, matched by LCID, is left out of the available box
                // so each language shows in one box only. For example, if both lists hold LCID
                // 1036, only the installed box shows it.
                if (culture.LCID != CultureInfo.InvariantCulture.LCID && !m_alInstalledLanguages.ContainsID(culture.LCID))
                    listAvailable.Items.Add(new LanguageItem(culture));
            }
        }

        private static void MoveSelected(ListBox from, ListBox to)
        {
            // The selection is copied first because removing items from the box while walking
            // SelectedItems would change the collection being enumerated.
            List<object> selected = new List<object>();
            foreach (object item in from.SelectedItems)
                selected.Add(item);
            foreach (object item in selected)
            {
                from.Items.Remove(item);
                to.Items.Add(item);
            }
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            // The invariant culture is kept as it was; the rest is what the installed list shows.
            List<FENMEROCultureInfo> installed = new List<FENMEROCultureInfo>();
            // Invariant entries were never put in a list box, so they are carried over from the
            // old list ahead of the listed ones.
            foreach (FENMEROCultureInfo culture in m_alInstalledLanguages)
            {
                if (culture.LCID == CultureInfo.InvariantCulture.LCID)
                    installed.Add(culture);
            }
            foreach (LanguageItem item in listInstalled.Items)
                installed.Add(item.Culture);

            // The store is updated before the caller's list is refilled. If this call throws, the
            // list and the dialog result stay as they were.
            m_oAppObject.LocalDataAccess.UpdateInstalledLanguages(installed);
            // The list is refilled in place rather than reassigned, so the reference the caller
            // holds sees the new contents.
            m_alInstalledLanguages.Clear();
            m_alInstalledLanguages.AddRange(installed);
            // Setting DialogResult closes the modal dialog with OK.
            DialogResult = DialogResult.OK;
        }

        private class LanguageItem
        {
            public LanguageItem(FENMEROCultureInfo culture)
            {
                Culture = culture;
            }

            public FENMEROCultureInfo Culture { get; private set; }

            public override string ToString()
            {
                // This text is what both boxes show and what they sort by.
                return Culture.NativeName;
            }
        }
    }

    /// <summary>Lookups in a list of cultures by culture ID (LCID).</summary>
    public static class FENMEROCultureInfoListExtensions
    {
        public static bool ContainsID(this List<FENMEROCultureInfo> cultures, int lcid)
        {
            // A linear search by LCID; it returns false for an empty list.
            return cultures.Exists(delegate (FENMEROCultureInfo culture) { return culture.LCID == lcid; });
        }
    }
}
