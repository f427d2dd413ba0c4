/*
 * A user control for viewing and editing the quote print headers of one user, where each header
 * has a name, an address, a logo and a default flag. Initialize must run first, because it stores
 * the users, chooses read-only or edit mode and creates the data-access object. After that, the
 * QuotePrintHeaders setter binds the list. Text and checkbox handlers set m_Unsaved, and
 * SaveCurrentHeader writes the fields back to the selected header or to a new one. Adds, edits and
 * deletes are only recorded in the shared list by setting each header's Action to New, Update or
 * Delete. The shown code calls the data-access object only for name-existence checks, user-name
 * lookups and a reload in batch-print mode.
 */
using System.IO;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.GeneralUI.Properties;
using ZALDETIA.GeneralUI.GeneralUIResources;
using ZALDETIA.User;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.UserManagement;
using UIImageHelpers = ZALDETIA.CommonLibrary.UI.ImageHelpers;

namespace ZALDETIA.GeneralUI
{
public partial class QuotePrintHeaderControl : UserControl
{
#region private variables
private clsApplicationObject m_oAppObject;
/// <summary>
/// Holds every loaded header, including those marked Delete. The list box shows a filtered copy of
/// it.
/// </summary>
private QuotePrintHeaderList m_lQuotePrintHeaders;
/// <summary>
/// Null means the fields describe a header not yet in the list, so a save creates one.
/// </summary>
private QuotePrintHeader m_oCurrentQuotePrintHeader;
// all controllable users
private UserDataMgtList m_lControllableUsers;
private clsUser m_oLogInUser;
// setting for this user
private UserDataMgt m_oCurrentEditUser;
/// <summary>
/// Path of the last imported logo file, kept so that SaveCurrentHeader can check the file's size.
/// </summary>
private string m_sFilePath;
private bool m_bReadOnly;
/// <summary>
/// Set by the field change handlers, by Add and by clearing; reset after a save, a refresh or a
/// selection.
/// </summary>
private bool m_Unsaved;
private Icon m_oCurrentIcon;
/// <summary>
/// When true, btnManage reloads the list from the data-access object instead of merging the
/// dialog's result.
/// </summary>
private bool m_bBatchPrint;
/// <summary>
/// Created in Initialize; the copy, save and selection paths depend on it.
/// </summary>
private IUserManagementDataAccess wsConnect;
#endregion

#region constructor
public QuotePrintHeaderControl()
{
	InitializeComponent();
}
#endregion

#region public properties
[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
[Browsable(false)]
public QuotePrintHeaderList QuotePrintHeaders
{
    get
    {
        return m_lQuotePrintHeaders;
    }
    set
    {
        m_lQuotePrintHeaders = value;

        // The list is sorted in place by RealName, so the caller's list is reordered as well.
        if (m_lQuotePrintHeaders != null)
        {
            m_lQuotePrintHeaders.Sort(delegate(QuotePrintHeader p1, QuotePrintHeader p2)
            {
                return p1.RealName.CompareTo(p2.RealName);
            });
            // The handlers are detached during binding so that filling the fields for the first
            // selected item does not mark the control unsaved.
            tbHeaderName.TextChanged -= tbHeaderName_TextChanged;
            tbAddress.TextChanged -= tbAddress_TextChanged;
            cbDefaultHeader.CheckedChanged -= cbDefaultHeader_CheckedChanged;
            lsbQuotePrintHeaders.DataSource = m_lQuotePrintHeaders;
            tbHeaderName.TextChanged += tbHeaderName_TextChanged;
            tbAddress.TextChanged += tbAddress_TextChanged;
            cbDefaultHeader.CheckedChanged += cbDefaultHeader_CheckedChanged;
        }
        else
        {
            // A null value becomes an empty list and the list box keeps its old DataSource. Later
            // code can still rely on a non-null list.
            m_lQuotePrintHeaders =  new QuotePrintHeaderList();
        }

        if (m_lQuotePrintHeaders.Count == 0)
        {
            // hide copy & delete button
            tsbDelete.Visible = false;
            tsbCopy.Visible = false;
            tsbAssign.Enabled = false;
        }
    }
}
#endregion

#region Initialize
public void Initialize(Icon CurrentIcon, clsApplicationObject AppObj, UserDataMgtList ControllableUsers, clsUser LogInUser, UserDataMgt CurrentEditUser, bool bReadOnly, bool bBatchPrint)
{
	m_oCurrentIcon = CurrentIcon;
	m_oAppObject = AppObj;
	m_lControllableUsers = ControllableUsers;
	m_oLogInUser = LogInUser;
    m_oCurrentEditUser = CurrentEditUser;
    // With no explicit edit user, the logged-in user is looked up among the controllable users by
    // UserID.
    if (m_oCurrentEditUser == null)
    {
        m_oCurrentEditUser = ControllableUsers.Find(delegate(UserDataMgt cu)
        {
            return cu.UserID == m_oLogInUser.UserID;
        });
    }
	m_bReadOnly = bReadOnly;
    m_bBatchPrint = bBatchPrint;

    lbLogoTip.Text = string.Format(Strings.DealerLogoSize, m_oAppObject.AppConfig.QuotePrintHeaderImageSize);
    wsConnect = ClassLibrary.CreateDataAccess(m_oAppObject.AppConfig, m_oLogInUser);

	if (bReadOnly)
	{
        tbHeaderName.ReadOnly = true;
        tbAddress.ReadOnly = true;
        cbDefaultHeader.Visible = false;
		tsbAdd.Visible = false;
		tsbCopy.Visible = false;
		tsbDelete.Visible = false;
		tsbAssign.Visible = false;
		tsbImportImage.Visible = false;
		tsbCancel.Visible = false;
		tsbSave.Visible = false;
        tsbClear.Visible = false;
        // The Manage button is shown in read-only mode unless a logged-in user exists and fails
        // the AddorEditQuotePrintHeaders check.
        if (m_oLogInUser != null && !m_oLogInUser.ValidateSecurity("AddorEditQuotePrintHeaders"))
        {
            btnManage.Visible = false;
        }
        else
        {
            btnManage.Visible = true;
        }
        tslDefaultHeaderTip.Visible = true;
        tslAssignedBy.Visible = true;
        gpHeaderList.Text = Strings.QuoteHeaderListTitleReadOnly;
        gpHeader.Text = Strings.QuoteHeaderInfoReadOnly;
        tssQuoteHeader.Visible = false;
	}
	else
	{
        tbHeaderName.ReadOnly = false;
        tbAddress.ReadOnly = false;
        cbDefaultHeader.Visible = true;
        tsbAdd.Visible = true;
        tsbDelete.Visible = true;
        tsbCopy.Visible = true;
		tsbImportImage.Visible = true;
		tsbCancel.Visible = true;
		tsbSave.Visible = true;
        tsbClear.Visible = true;
        tslAssignedBy.Visible = false;
        tslDefaultHeaderTip.Visible = false;
        gpHeaderList.Text = Strings.QuoteHeaderListEdit;
        gpHeader.Text = Strings.QuoteHeaderInfoEdit;
        // Assigning a header needs at least one controllable user to assign it to.
        if (m_lControllableUsers == null 
            || (m_lControllableUsers != null && m_lControllableUsers.Count == 0))
        {
            tsbAssign.Enabled = false;
        }
        else
        {
            tsbAssign.Enabled = true;
        }
        btnManage.Visible = false;
        tssQuoteHeader.Visible = true;
        pnlManage.Visible = false;
	}
	m_Unsaved = false;
}
#endregion

#region public function
/// <summary>
/// Returns true when nothing is pending. Otherwise it tries to save and returns the result, so a
/// caller can stop on false, for example when the name is empty.
/// </summary>
public bool CheckUnsavedItem()
{
    if (!m_Unsaved)
    {
        return true;
    }
    return SaveCurrentHeader();
}
#endregion

#region toolstrip events
private void tsbAdd_Click(object sender, EventArgs e)
{
    bool bRet = true;
    // Pending edits are saved first. If that save is rejected, the fields are left untouched so
    // that the user can correct them.
    if (m_Unsaved)
    {
        bRet = SaveCurrentHeader();
    }

    if (bRet)
    {
        tbHeaderName.Text = string.Empty;
        tbAddress.Text = string.Empty;
        pbLogo.Image = null;
        cbDefaultHeader.Checked = false;
        scQuotePrintHeader.Panel2Collapsed = false;
        // A null current header makes the next save create a new header rather than update the
        // selected one.
        m_oCurrentQuotePrintHeader = null;
        m_Unsaved = true;
    }
}

private void tsbCopy_Click(object sender, EventArgs e)
{
    string sSelctedHeaderName = string.Empty;
    foreach (QuotePrintHeader qph in lsbQuotePrintHeaders.SelectedItems)
    {
        if (qph != null)
        {
            QuotePrintHeader newItem = qph.Copy();

            // Check newname
            bool bRet = false;

            // Each pass renames the copy if its name matches a non-deleted local header or is
            // reported by the service. The loop continues while bRet is true. In the rename
            // branch, bRet keeps the local result. Otherwise it takes the service's answer.
            do
            {
                QuotePrintHeader checkItem = QuotePrintHeaders.Find(delegate(QuotePrintHeader qph1)
                {
                    return qph1.RealName == newItem.RealName;
                });
                bRet = (checkItem != null && checkItem.Action != QuotePrintHeaderAction.Delete);

                // check with local webservice
                if (bRet || wsConnect.IsQuotePrintHeaderExist(newItem.RealName))
                {
                    // add suffix name
                    int iPos = newItem.RealName.IndexOf("of");
                    // The count is read between index 4 and the character before "of". For "abcd2
                    // of X", iPos is 6, sCount is "2" and the name becomes "abcd3 of X". For "abcd
                    // of X", sCount is empty, no text is removed, and "2" is inserted to give
                    // "abcd2 of X".
                    string sCount = newItem.RealName.Substring(4, iPos - 1 - 4);
                    int iCount = 0;
                    if (int.TryParse(sCount, out iCount))
                    {
                        iCount++;
                        newItem.RealName = newItem.RealName.Remove(4, iPos - 1 - 4);
                    }
                    else
                    {
                        iCount = 2;
                    }
                    newItem.RealName = newItem.RealName.Insert(4, iCount.ToString());
                }
                else
                {
                    // check with webservice
                    bRet = wsConnect.IsQuotePrintHeaderExist(newItem.RealName);
                }
            } while (bRet);

            // The copy gets a new Action and becomes the current header. RefreshHeaderList then
            // selects it by name.
            newItem.Action = QuotePrintHeaderAction.New;
            m_oCurrentQuotePrintHeader = newItem;
            QuotePrintHeaders.Add(newItem);
            sSelctedHeaderName = newItem.RealName;
        }
    }
    RefreshHeaderList(sSelctedHeaderName);
}

private void tsbDelete_Click(object sender, EventArgs e)
{
    foreach (QuotePrintHeader qph in lsbQuotePrintHeaders.SelectedItems)
    {
        if (qph != null)
        {
            // Headers are only marked, not removed. The refresh and the duplicate-name checks both
            // skip headers marked Delete.
            qph.Action = QuotePrintHeaderAction.Delete;
        }
    }
    ClearCuttentHeader();
    // Runs after ClearCuttentHeader and resets m_Unsaved to false, so the cleared fields do not
    // count as a pending edit.
    RefreshHeaderList("");
}

private void tsbAssign_Click(object sender, EventArgs e)
{
    QuotePrintHeader oSelectedHeader = lsbQuotePrintHeaders.SelectedItem as QuotePrintHeader;
    using (FormAssignQuoteHeader dlg = new FormAssignQuoteHeader(QuotePrintHeaders, m_lControllableUsers, oSelectedHeader))
    {
        if (dlg.ShowDialog(this) == DialogResult.OK)
        {
            // The dialog's list replaces the whole collection through the setter, which sorts and
            // rebinds it.
            QuotePrintHeaders = dlg.SelectedUserHeaders;
        }
    }
}

private void tsbImportImage_Click(object sender, EventArgs e)
{
    ofdImportImage = new System.Windows.Forms.OpenFileDialog();
    ofdImportImage.CheckFileExists = true;
    ofdImportImage.CheckPathExists = true;
    ofdImportImage.Filter = "JPEG|*.jpg;*.jpeg;|BMP|*.bmp|PNG|*.png";
    ofdImportImage.Multiselect = false;
    if (ofdImportImage.ShowDialog() == DialogResult.OK)
    {
        // The path is kept so that the file's size in KB can be checked against the configured
        // limit at save time.
        m_sFilePath = ofdImportImage.FileName;
        Image oTemp = Image.FromFile(m_sFilePath);
        pbLogo.Image = oTemp;
        // Only the picture box changes here. The header's Logo bytes are written by
        // SaveCurrentHeader.
        m_Unsaved = true;
    }
}

private void tsbClear_Click(object sender, EventArgs e)
{
    ClearCuttentHeader();
}

private void tsbSave_Click(object sender, EventArgs e)
{
    // Save does nothing when there are no pending edits.
    if (m_Unsaved)
    {
        SaveCurrentHeader();
    }
}

private void tsbCancel_Click(object sender, EventArgs e)
{
    tbHeaderName.Text = string.Empty;
    tbAddress.Text = string.Empty;
    pbLogo.Image = null;
    cbDefaultHeader.Checked = false;
    // Cancel discards the field edits, collapses the detail panel and leaves the header list
    // unchanged.
    scQuotePrintHeader.Panel2Collapsed = true;
    m_oCurrentQuotePrintHeader = null;
    m_Unsaved = false;
}
#endregion

#region control events
private void lbQuotePrintHeaders_SelectedIndexChanged(object sender, EventArgs e)
{
    QuotePrintHeader oHeader = lsbQuotePrintHeaders.SelectedItem as QuotePrintHeader;
    if (oHeader != null)
    {
        tbHeaderName.Text = oHeader.RealName;
        tbAddress.Text = oHeader.FormattedAddressInfomation;
        if (UIImageHelpers.LoadImage(oHeader.Logo, out Image oTemp))
        {
            pbLogo.Image = oTemp;
        }
        cbDefaultHeader.Checked = oHeader.Default;
        m_oCurrentQuotePrintHeader = oHeader;
        // Copy and Delete reappear only for users who pass the security check, and only in edit
        // mode.
        if(m_oLogInUser.ValidateSecurity("AddorEditQuotePrintHeaders") && !m_bReadOnly)
        {
            tsbDelete.Visible = true;
            tsbCopy.Visible = true;
        }
        scQuotePrintHeader.Panel2Collapsed = false;

        string assignedName = string.Empty;
        // The delegate matches only when the user's ID equals the header's AssignedUserID.
        UserDataMgt tempUser = m_lControllableUsers.Find(delegate(UserDataMgt cu)
        {
            if (cu.UserID != oHeader.AssignedUserID)
            {
                return false;
            }
            return (cu.UserID == oHeader.AssignedUserID);
        });
        if (tempUser != null)
        {
            assignedName = tempUser.UserName;
        }

        // If no controllable user matches, the name comes from the first entry the service returns
        // for AssignedUserID.
        if (string.IsNullOrEmpty(assignedName))
        {
            assignedName = wsConnect.GetUserInfo(oHeader.AssignedUserID.Value)[0].UserName;
        }
        tslAssignedBy.Text = string.Format(Strings.QuoteHeaderAssignedBy, assignedName);
        // This is set last because filling the text boxes above raised TextChanged, which had set
        // m_Unsaved to true.
        m_Unsaved = false;
    }
}
#endregion

#region private function
private void RefreshHeaderList(string sHeaderName)
{
	// Clearing DataSource first forces the list box to bind the new filtered list.
	lsbQuotePrintHeaders.DataSource = null;
    // The list box shows only headers that are not marked Delete and that list the current edit
    // user in RelatedUsers, sorted by RealName.
    List<QuotePrintHeader> oDisplayHeaders = m_lQuotePrintHeaders.FindAll(delegate(QuotePrintHeader qph)
    {
        return qph.Action != QuotePrintHeaderAction.Delete && qph.RelatedUsers.Contains(m_oCurrentEditUser.UserID);
    });
    oDisplayHeaders.Sort(delegate(QuotePrintHeader p1, QuotePrintHeader p2)
    {
        return p1.RealName.CompareTo(p2.RealName);
    });
    lsbQuotePrintHeaders.DataSource = oDisplayHeaders;
    lsbQuotePrintHeaders.DisplayMember = "Name";
    if (!string.IsNullOrEmpty(sHeaderName))
    {
        lsbQuotePrintHeaders.SelectedItems.Clear();
        // The name is searched in the full list. Setting SelectedItem, or SelectedIndex below,
        // raises SelectedIndexChanged, which loads that header into the fields.
        lsbQuotePrintHeaders.SelectedItem = QuotePrintHeaders.Find (delegate(QuotePrintHeader qph)
        {
            return qph.RealName == sHeaderName;
        });
    }
    else if (lsbQuotePrintHeaders.Items.Count > 0)
    {
        lsbQuotePrintHeaders.SelectedIndex = 0;
    }
    // This counts the full list, including deleted headers, not only the rows shown.
    if (m_lQuotePrintHeaders.Count > 0)
    {
        if (!m_bReadOnly)
        {
            tsbDelete.Visible = true;
            tsbCopy.Visible = true;
        }
        if (m_lControllableUsers.Count > 0)
        {
            tsbAssign.Enabled = true;
        }
    }
    m_Unsaved = false;
}

/// <summary>
/// Checks run in this order: empty name, duplicate name, logo size, default confirmation. Any
/// rejection returns false before a header is changed. A header that keeps its own name is not
/// checked as a duplicate of itself.
/// </summary>
private bool SaveCurrentHeader()
{
    if (string.IsNullOrEmpty(tbHeaderName.Text.Trim()))
    {
        MessageBox.Show(Strings.QuoteHeaderIsEmpty, ParentForm.Text);
        return false;
    }
    // Duplicate names are checked only for pending edits, either on a new header or on an existing
    // header that is not marked New and whose trimmed name changed. For example, renaming "A" to
    // "B" is rejected if a local "B" is not marked Delete. If no such local "B" exists, the
    // service is asked whether "B" exists.
    if (m_Unsaved && (m_oCurrentQuotePrintHeader == null || (m_oCurrentQuotePrintHeader != null && m_oCurrentQuotePrintHeader.Action != QuotePrintHeaderAction.New && m_oCurrentQuotePrintHeader.RealName.Trim() != tbHeaderName.Text.Trim())))
    {
        QuotePrintHeader oHead = QuotePrintHeaders.Find(qph => qph.RealName == tbHeaderName.Text.Trim());
        if (oHead == null || (oHead != null && oHead.Action == QuotePrintHeaderAction.Delete))
        {
            if (wsConnect.IsQuotePrintHeaderExist(tbHeaderName.Text))
            {
                MessageBox.Show(Strings.QuoteHeaderNameHasExists, ParentForm.Text);
                return false;
            }
        }
        else
        {
            MessageBox.Show(Strings.QuoteHeaderNameHasExists, ParentForm.Text);
            return false;
        }
    }
    if (!string.IsNullOrEmpty(m_sFilePath))
    {
        FileInfo oFilInfo = new FileInfo(m_sFilePath);
        // The size is in whole KB from integer division. A 150,000-byte file counts as 146 KB and
        // is rejected when the limit is 100.
        if (oFilInfo.Length / 1024 > m_oAppObject.AppConfig.QuotePrintHeaderImageSize)
        {
            MessageBox.Show(string.Format(Strings.QuoteHeaderLogoSizeExceed, m_oAppObject.AppConfig.QuotePrintHeaderImageSize), ParentForm.Text);
            return false;
        }
    }
    if (cbDefaultHeader.Checked)
    {
        DialogResult drRet = MessageBox.Show(Strings.QuoteHeaderDefaultSettingChange, ParentForm.Text, MessageBoxButtons.YesNo);
        // Answering No saves the header as non-default instead of cancelling the save.
        if (drRet == DialogResult.No)
        {
            cbDefaultHeader.Checked = false;
        }
        else
        {
            // reset other default item in m_lQuotePrintHeaders as not defalut item
            foreach (QuotePrintHeader oTemp in QuotePrintHeaders)
            {
                if (oTemp.Default)
                {
                    oTemp.Default = false;
                    oTemp.Action = QuotePrintHeaderAction.Update;
                }
            }
        }
    }
    // Add a new item
    string sName = tbHeaderName.Text;
    string sFormattedAddressInfomation = tbAddress.Text;
    if (m_oCurrentQuotePrintHeader == null)
    {
        QuotePrintHeader item = new QuotePrintHeader();
        item.QuotePrintHeaderID = Guid.NewGuid();
        item.RealName = sName;
        if (pbLogo.Image != null)
        {
            byte[] imageBytes;
            if (UIImageHelpers.GetImage(pbLogo.Image, out imageBytes))
            {
                item.Logo = imageBytes;
            }
            item.LogoID = ImageHelpers.GetHashCode(pbLogo.Image);
        }
        item.FormattedAddressInfomation = sFormattedAddressInfomation;
        item.Default = cbDefaultHeader.Checked;
        // AssignedBy is 0 when the logged-in user edits their own headers, and 1 when editing
        // another user's headers.
        item.AssignedBy = ((m_oLogInUser.UserID == m_oCurrentEditUser.UserID) ? 0 : 1);
        item.AssignedUserID = m_oLogInUser.UserID;
        item.UserID = m_oCurrentEditUser.UserID;
        item.RelatedUsers = new List<Guid>();
        item.Action = QuotePrintHeaderAction.New;
        // RelatedUsers gets the logged-in user and the edit user. When both are the same person,
        // the ID is added only once.
        item.RelatedUsers.Add(m_oLogInUser.UserID);
        if (!item.RelatedUsers.Exists(delegate(Guid ru)
        {
            return (ru == m_oCurrentEditUser.UserID);
        }))
        {
            item.RelatedUsers.Add(m_oCurrentEditUser.UserID);
        }
        QuotePrintHeaders.Add(item);
    }
    else
    {
        // update other data
        m_oCurrentQuotePrintHeader.RealName = sName;
        // The logo is replaced only when the image's hash differs from the stored bytes, or when
        // no logo is stored yet.
        if (pbLogo.Image != null && (m_oCurrentQuotePrintHeader.Logo == null || ImageHelpers.GetHashCode(pbLogo.Image) != ImageHelpers.GetHashCode(m_oCurrentQuotePrintHeader.Logo)))
        {
            byte[] imageBytes;
            if (UIImageHelpers.GetImage(pbLogo.Image, out imageBytes))
            {
                m_oCurrentQuotePrintHeader.Logo = imageBytes;
            }
            m_oCurrentQuotePrintHeader.LogoID = ImageHelpers.GetHashCode(pbLogo.Image);
        }
        m_oCurrentQuotePrintHeader.FormattedAddressInfomation = sFormattedAddressInfomation;
        m_oCurrentQuotePrintHeader.Default = cbDefaultHeader.Checked;
        // An update always records the logged-in user as the assigner, whoever assigned the header
        // before.
        m_oCurrentQuotePrintHeader.AssignedBy = 0;
        m_oCurrentQuotePrintHeader.AssignedUserID = m_oLogInUser.UserID;
        m_oCurrentQuotePrintHeader.UserID = m_oCurrentEditUser.UserID;
        if (!m_oCurrentQuotePrintHeader.RelatedUsers.Exists(delegate(Guid ru)
        {
            return (ru == m_oLogInUser.UserID);
        }))
        {
            m_oCurrentQuotePrintHeader.RelatedUsers.Add(m_oLogInUser.UserID);
        }
        if (!m_oCurrentQuotePrintHeader.RelatedUsers.Exists(delegate(Guid ru)
        {
            return (ru == m_oCurrentEditUser.UserID);
        }))
        {
            m_oCurrentQuotePrintHeader.RelatedUsers.Add(m_oCurrentEditUser.UserID);
        }
        m_oCurrentQuotePrintHeader.Action = QuotePrintHeaderAction.Update;
    }
    // The refresh reselects the saved header by its new name, which reloads its fields from the
    // list.
    RefreshHeaderList(sName);
    m_Unsaved = false;
    return true;
}
    
private void ClearCuttentHeader()
{
    tbHeaderName.Text = string.Empty;
    tbAddress.Text = string.Empty;
    pbLogo.Image = null;
    cbDefaultHeader.Checked = false;
    m_oCurrentQuotePrintHeader = null;
    // The blank fields count as a pending new header. SaveCurrentHeader rejects it while the name
    // is empty.
    m_Unsaved = true;
}
#endregion

#region custom control events
private void tbHeaderName_TextChanged(object sender, EventArgs e)
{
    m_Unsaved = true;
}

private void tbAddress_TextChanged(object sender, EventArgs e)
{
    m_Unsaved = true;
}

private void btnManage_Click(object sender, EventArgs e)
{
    using (FormQuotePrintHeader dlg = new FormQuotePrintHeader())
    {
        // Only the rows shown whose AssignedUserID is the logged-in user are passed to the
        // management dialog.
        QuotePrintHeaderList oListTemp = new QuotePrintHeaderList();
        foreach (object oTemp in lsbQuotePrintHeaders.Items)
        {
            if (oTemp is QuotePrintHeader)
            {
                QuotePrintHeader qph = oTemp as QuotePrintHeader;
                if (qph != null && qph.AssignedUserID == m_oLogInUser.UserID)
                {
                    oListTemp.Add(qph);
                }
            }
        }

        dlg.Initialize(m_oCurrentIcon, m_oAppObject, m_oLogInUser, m_oCurrentEditUser, false, false, oListTemp);
        if (dlg.ShowDialog(this) == DialogResult.OK)
        {
            // update
            if (m_bBatchPrint)
            {
                m_lQuotePrintHeaders = wsConnect.GetQuotePrintHeaders(m_oCurrentEditUser.UserID, true);
            }
            else
            {
                // The list is rebuilt from the dialog's headers and then from the displayed rows
                // that the dialog did not return. Headers not shown in the list box, such as
                // deleted ones or those of other users, are not carried over.
                m_lQuotePrintHeaders.Clear();
                bool bNeedReplaceDefault = false;
                foreach (QuotePrintHeader oTemp in dlg.QuotePrintHeaders)
                {
                    if (oTemp.Default)
                    {
                        bNeedReplaceDefault = true;
                    }
                    oTemp.UserID = m_oCurrentEditUser.UserID;
                    m_lQuotePrintHeaders.Add(oTemp);
                }
                foreach (object oTemp in lsbQuotePrintHeaders.Items)
                {
                    if (oTemp is QuotePrintHeader)
                    {
                        QuotePrintHeader oTemp1 = oTemp as QuotePrintHeader;
                        if (!m_lQuotePrintHeaders.Exists(qph => qph.QuotePrintHeaderID == oTemp1.QuotePrintHeaderID))
                        {
                            // If the dialog returned a default header, any other default row loses
                            // its flag and is marked Update. This keeps at most one default from
                            // this merge.
                            if (oTemp1.Default && bNeedReplaceDefault)
                            {
                                oTemp1.Default = false;
                                oTemp1.Action = QuotePrintHeaderAction.Update;
                            }
                            oTemp1.UserID = m_oCurrentEditUser.UserID;
                            m_lQuotePrintHeaders.Add(oTemp1);
                        }
                    }
                }
            }
            // The fields are cleared first and the refresh then selects the first row and resets
            // m_Unsaved.
            ClearCuttentHeader();
            RefreshHeaderList("");
        }
    }
}

private void cbDefaultHeader_CheckedChanged(object sender, EventArgs e)
{
    // The checkbox handler is detached in the setter while the list is bound, like the text
    // handlers.
    m_Unsaved = true;
}
#endregion
}
}
