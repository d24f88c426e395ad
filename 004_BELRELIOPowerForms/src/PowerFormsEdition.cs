/*
 * Names two editions with implicit values, Standard 0 and Advanced 1.
 */
namespace BELRELIO.PowerForms
{
    public enum PowerFormsEdition
    {
        Standard,
        Advanced
    }
}
