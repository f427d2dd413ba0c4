// FormDiscount, FormAddEditPriceMods, PriceModFormCaptionType: declared nowhere; written from their callers.
// FormDiscount is the classic price modifier and discount editor LineItemDiscountsShared opens: the DiscountControl for the
// dealer lists and, where the customer list is used, one for the customer's modifiers. FormAddEditPriceMods is the small
// dialog DiscountControl adds and edits one modifier or discount with.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace ZALDETIA.PriceMods
{
    public enum PriceModFormCaptionType
    {
        PriceMods,
        Discounts
    }

    public class FormDiscount : Form
    {
        private readonly DiscountControl discountControlDealer = new DiscountControl();
        private readonly DiscountControl discountControlCustomer = new DiscountControl();
        private readonly bool m_bShowCustomer;

        /// <summary>
        /// The view-only flag overrides both edit rights, and the price modifier right also grants
        /// discount editing; the two flags, the negative limit and the customer switch are all
        /// worked out before any control is built.
        /// </summary>
        public FormDiscount(clsNameValueVisibleList PriceMods, clsNameValueVisibleList Discounts, clsNameValueVisibleList CustomerPriceMods,
            double ListPrice, clsUser User, clsApplicationConfiguration AppConfig, bool ViewOnly, clsNameValueVisibleList CostMods)
        {
            // As in FormPriceModsDiscounts: the edit rights need the configuration's setting and the user's right; view only takes both away.
            bool canEditPriceMods = AppConfig != null && AppConfig.EditCustomPriceMods && User.ValidateSecurity("EditCustomPriceMods") && !ViewOnly;
            // Discounts are editable when the view is not read-only and either the price modifier
            // right is held or the user has the EditDealerDiscounts right.
            bool canEditDiscounts = !ViewOnly && (canEditPriceMods || User.ValidateSecurity("EditDealerDiscounts"));
            // Without a configuration the limit falls to 0, which the add/edit dialog's check
            // treats as allowing no negative value at all.
            float maxNegative = AppConfig != null ? AppConfig.MaxDealerCustomPricingNegativeValue : 0f;
            // The customer panel needs both the configuration switch and a customer list; either
            // one missing leaves a single dealer panel.
            m_bShowCustomer = AppConfig != null && AppConfig.UseCustomerListPrice && CustomerPriceMods != null;

            Text = PriceModsDiscountsResources.Strings.Discount;
            ClientSize = new Size(520, 420);
            StartPosition = FormStartPosition.CenterParent;
            Button btnAccept = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            Button btnCancel = new Button { Text = PriceModsDiscountsResources.Strings.CloseButton, DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnAccept.Location = new Point(ClientSize.Width - 170, ClientSize.Height - 32);
            btnCancel.Location = new Point(ClientSize.Width - 85, ClientSize.Height - 32);
            // With nothing editable only the Close button shows, and it returns Cancel.
            btnAccept.Visible = canEditPriceMods || canEditDiscounts;
            AcceptButton = btnAccept;
            CancelButton = btnCancel;

            // The layout is 40 pixels shorter than the form so the buttons placed at the bottom
            // are not covered; it has two rows only when the customer panel is added.
            TableLayoutPanel layout = new TableLayoutPanel { Location = new Point(0, 0), Size = new Size(ClientSize.Width, ClientSize.Height - 40),
                Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right, RowCount = m_bShowCustomer ? 2 : 1, ColumnCount = 1 };
            discountControlDealer.Dock = DockStyle.Fill;
            layout.Controls.Add(discountControlDealer);
            // The dealer and customer controls share the same edit right and limit; the dealer
            // control gets false in the seventh slot where the customer control gets true. The ref
            // arguments are this constructor's own parameters, so anything the control assigns to
            // them stays inside this constructor.
            discountControlDealer.Initialize(ref Discounts, ref PriceMods, User, ListPrice, canEditPriceMods, maxNegative, false, canEditDiscounts);
            discountControlDealer.LoadData();
            if (m_bShowCustomer)
            {
                // The customer control gets an empty discount list of its own and false for
                // discount editing, so only the customer's modifiers are offered there.
                clsNameValueVisibleList noDiscounts = new clsNameValueVisibleList();
                discountControlCustomer.Dock = DockStyle.Fill;
                layout.Controls.Add(discountControlCustomer);
                discountControlCustomer.Initialize(ref noDiscounts, ref CustomerPriceMods, User, ListPrice, canEditPriceMods, maxNegative, true, false);
                discountControlCustomer.LoadData();
            }
            Controls.Add(layout);
            Controls.Add(btnAccept);
            Controls.Add(btnCancel);
        }

        /// <summary>Shows the customer's net price and the quote's markup or discount under the customer list, else under the dealer's.</summary>
        public void ShowCustomerNetPriceAndDiscountPercent(MarkupTypes quoteMarkupType, double markupPercent, double netPrice)
        {
            (m_bShowCustomer ? discountControlCustomer : discountControlDealer).ShowNetPriceAndDiscountPercent(quoteMarkupType, markupPercent, netPrice);
        }

        public bool UpdatedPriceMods { get { return discountControlDealer.UpdatedPriceMods; } }
        public bool UpdatedDiscounts { get { return discountControlDealer.UpdatedDiscounts; } }
        /// <summary>
        /// False whenever the customer panel is hidden, even though its control object still
        /// exists.
        /// </summary>
        public bool UpdatedCustomerPriceMods { get { return m_bShowCustomer && discountControlCustomer.UpdatedPriceMods; } }
    }

    public class FormAddEditPriceMods : Form
    {
        private readonly TextBox txtName = new TextBox();
        private readonly TextBox txtValue = new TextBox();
        /// <summary>
        /// Null until Initialize runs; Accept writes the name and value into this object, so
        /// Initialize must come before the user can press OK.
        /// </summary>
        private clsNameValueVisible m_oPriceMod;
        private float m_fMaxNegativeValue;

        public FormAddEditPriceMods()
        {
            ClientSize = new Size(320, 110);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = false;
            MinimizeBox = false;
            Controls.Add(new Label { Text = "Name", Location = new Point(10, 12), AutoSize = true });
            Controls.Add(new Label { Text = "Value", Location = new Point(10, 42), AutoSize = true });
            txtName.SetBounds(80, 10, 230, 20);
            txtValue.SetBounds(80, 40, 230, 20);
            Button btnAccept = new Button { Text = "OK", Location = new Point(150, 75) };
            Button btnCancel = new Button { Text = PriceModsDiscountsResources.Strings.CloseButton, Location = new Point(235, 75), DialogResult = DialogResult.Cancel };
            // The OK button has no DialogResult of its own, so the dialog stays open until Accept
            // accepts the input and sets OK itself.
            btnAccept.Click += (s, e) => Accept();
            AcceptButton = btnAccept;
            CancelButton = btnCancel;
            Controls.AddRange(new Control[] { txtName, txtValue, btnAccept, btnCancel });
            // Callers that edit discounts switch the caption afterwards with SetCaption.
            SetCaption(PriceModFormCaptionType.PriceMods);
        }

        /// <summary>The modifier is changed in place on OK; an existing one (edit) keeps its name.</summary>
        public void Initialize(clsNameValueVisible priceMod, bool edit, float maxDealerCustomPricingNegativeValue)
        {
            m_oPriceMod = priceMod;
            m_fMaxNegativeValue = maxDealerCustomPricingNegativeValue;
            txtName.Text = priceMod.Name ?? string.Empty;
            txtValue.Text = priceMod.Value ?? string.Empty;
            // The name is locked only when editing a modifier that is not custom; a new modifier
            // or a custom one keeps an editable name.
            txtName.ReadOnly = edit && !priceMod.Custom;
        }

        public void SetCaption(PriceModFormCaptionType captionType)
        {
            Text = captionType == PriceModFormCaptionType.Discounts ? PriceModsDiscountsResources.Strings.Discount : "Price Modifier";
        }

        /// <summary>A number is required, and a negative one not below the limit (as FormGroupedMods checks).</summary>
        private void Accept()
        {
            double value;
            // A negative value is refused when it is below the limit: with a limit of -10, "-5"
            // passes and "-15" fails; with a limit of 0 every negative fails. Text that does not
            // parse in the current culture fails too.
            if (!double.TryParse(txtValue.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out value) || (value < 0 && value < m_fMaxNegativeValue))
            {
                MessageBox.Show(this, PriceModsDiscountsResources.Strings.PleaseEnterAValidNumber + m_fMaxNegativeValue.ToString() + ") for price modifier " + txtName.Text + ".", Text);
                return;
            }
            m_oPriceMod.Name = txtName.Text;
            // The value is stored as the text typed, not as the parsed number.
            m_oPriceMod.Value = txtValue.Text;
            DialogResult = DialogResult.OK;
        }
    }
}
