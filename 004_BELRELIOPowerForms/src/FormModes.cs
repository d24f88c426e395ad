/*
 * Names three form modes; RunMode is 0, so default(FormModes) is RunMode.
 */
namespace BELRELIO.PowerForms
{
    public enum FormModes
    {
        RunMode = 0,
        DesignMode = 1,
        AdvancedDesign = 2,
    }
}
