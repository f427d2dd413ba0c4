/*
 * Contract for a project information field: a read-only answered state plus a required flag and
 * display names.
 */
namespace WeltaRia.TouchQuote
{
    internal interface IProjectInformationField
    {
        bool IsAnswered { get; }
        bool IsRequired { get; set; }
        string FieldDisplayName { get; set; }
        string FieldDisplayNameSaved { get; set; }                
    }
}
