/*
 * Opens the attachment editor on an attachment with two quote sources, changes the description and
 * the source through the named controls, and clicks OK. It then checks the attachment and the
 * form's SelectedSource.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class FormEditQuoteAttachmentTests
    {
        // OK writes the edited description into the working copy, marks it dirty and reports the chosen source.
        [Fact]
        public void EditedAttachmentIsMarkedDirtyAndMovesToTheChosenSource()
        {
            var attachment = new QuoteAttachmentBase { AttachmentFileName = "plan.pdf", Description = "old" };
            var quote = new AttachmentSourceInfo(AttachmentSourceType.Quote, null, null);
            // The two sources are built from identical arguments but are distinct objects, so
            // Assert.Same proves that the picked instance is reported back and not merely an equal
            // one.
            var other = new AttachmentSourceInfo(AttachmentSourceType.Quote, null, null);
            using (var form = new FormEditQuoteAttachment(null, attachment, null, quote, new List<AttachmentSourceInfo> { quote, other }))
            {
                form.Show();
                form.Controls.Find("txtDescription", true)[0].Text = "new";
                ((ComboBox)form.Controls.Find("cboSource", true)[0]).SelectedItem = other;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                // The assertions read the attachment object passed in, so the form must write its
                // edits onto that object.
                Assert.Equal("new", attachment.Description);
                Assert.True(attachment.Dirty);
                Assert.Same(other, form.SelectedSource);
            }
        }
    }
}
