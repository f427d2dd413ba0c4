/*
 * Describes one display row of quote line data as ready-made strings. An input object wraps that
 * row together with the application object, the quote, its current task, workflow details and
 * sales territories. An output object hands a row back.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class CustomItemsControlRowDisplayData
    {
        public string QuoteNumber { get; set; }
        public string LineNumber { get; set; }
        public string Description { get; set; }
        public string DueDate { get; set; }
        /// <summary>
        /// Each date shown as text has a DateTime beside it, so the row holds both the displayed
        /// string and the date value itself; nothing here keeps the two in step.
        /// </summary>
        public DateTime DueDateAuxValue { get; set; }
        public string ClientName { get; set; }
        public string Brand { get; set; }
        public string Territory { get; set; }
        public string SubmissionDate { get; set; }
        public DateTime SubmissionDateAuxValue { get; set; }
        public string OriginalSubmissionDate { get; set; }
        public DateTime OriginalSubmissionDateAuxValue { get; set; }
        public string Comments { get; set; }
    }

    public class ModifyCustomItemsControlRowDisplayDataInput
    {
        public clsApplicationObject AppObject { get; set; }
        // Input/Output
        public CustomItemsControlRowDisplayData CurrentRowDisplayData { get; set; }
        public QuoteWFInfo QuoteWorkflowInfo { get; set; }
        public SalesTerritoryList SalesTerritories { get; set; }
        public clsQuotation Quote { get; set; }
        public QuoteTask CurrentTask { get; set; }
    }

    public class ModifyCustomItemsControlRowDisplayDataOutput
    {
        // Input/Output
        public CustomItemsControlRowDisplayData CurrentRowDisplayData { get; set; }
    }
}
